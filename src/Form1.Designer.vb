<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.CbbCOMPorts = New System.Windows.Forms.ComboBox()
        Me.BtnConnect = New System.Windows.Forms.Button()
        Me.BtnStartCapture = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblP1 = New System.Windows.Forms.Label()
        Me.CbbBaudRate = New System.Windows.Forms.ComboBox()
        Me.LblBattery = New System.Windows.Forms.Label()
        Me.LblLabelBattery = New System.Windows.Forms.Label()
        Me.LblCurrentFlash = New System.Windows.Forms.Label()
        Me.PgbBytesReceived = New System.Windows.Forms.ProgressBar()
        Me.LblElapsedTime = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LblPacketNo = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.LblComplete = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LblBytes = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblBytesReceived = New System.Windows.Forms.Label()
        Me.LblTimeout = New System.Windows.Forms.Label()
        Me.chkXmodemType = New System.Windows.Forms.CheckBox()
        Me.CbbDateFormat = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TmrMsec = New System.Windows.Forms.Timer(Me.components)
        Me.TmrSeconds = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LblPkt = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LblNakCount = New System.Windows.Forms.Label()
        Me.LblACK = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.grpUNITS = New System.Windows.Forms.GroupBox()
        Me.grpFlow = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rdoM3 = New System.Windows.Forms.RadioButton()
        Me.rdoGallons = New System.Windows.Forms.RadioButton()
        Me.rdoLiters = New System.Windows.Forms.RadioButton()
        Me.grpPressure = New System.Windows.Forms.GroupBox()
        Me.rdoPSI = New System.Windows.Forms.RadioButton()
        Me.rdoBar = New System.Windows.Forms.RadioButton()
        Me.grpTemperatureUnits = New System.Windows.Forms.GroupBox()
        Me.rdoFarenheit = New System.Windows.Forms.RadioButton()
        Me.rdoCelcius = New System.Windows.Forms.RadioButton()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpUNITS.SuspendLayout()
        Me.grpFlow.SuspendLayout()
        Me.grpPressure.SuspendLayout()
        Me.grpTemperatureUnits.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'CbbCOMPorts
        '
        Me.CbbCOMPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbbCOMPorts.Location = New System.Drawing.Point(34, 19)
        Me.CbbCOMPorts.Name = "CbbCOMPorts"
        Me.CbbCOMPorts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CbbCOMPorts.Size = New System.Drawing.Size(74, 21)
        Me.CbbCOMPorts.TabIndex = 1
        Me.CbbCOMPorts.TabStop = False
        '
        'BtnConnect
        '
        Me.BtnConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnConnect.Location = New System.Drawing.Point(34, 71)
        Me.BtnConnect.Name = "BtnConnect"
        Me.BtnConnect.Size = New System.Drawing.Size(74, 21)
        Me.BtnConnect.TabIndex = 2
        Me.BtnConnect.TabStop = False
        Me.BtnConnect.Text = "Connect"
        Me.BtnConnect.UseVisualStyleBackColor = True
        '
        'BtnStartCapture
        '
        Me.BtnStartCapture.Location = New System.Drawing.Point(11, 97)
        Me.BtnStartCapture.Name = "BtnStartCapture"
        Me.BtnStartCapture.Size = New System.Drawing.Size(120, 25)
        Me.BtnStartCapture.TabIndex = 19
        Me.BtnStartCapture.TabStop = False
        Me.BtnStartCapture.Text = "Start Data Capture"
        Me.BtnStartCapture.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblP1)
        Me.GroupBox3.Controls.Add(Me.CbbBaudRate)
        Me.GroupBox3.Controls.Add(Me.LblBattery)
        Me.GroupBox3.Controls.Add(Me.LblLabelBattery)
        Me.GroupBox3.Controls.Add(Me.LblCurrentFlash)
        Me.GroupBox3.Controls.Add(Me.PgbBytesReceived)
        Me.GroupBox3.Controls.Add(Me.LblElapsedTime)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.LblPacketNo)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.lblFilename)
        Me.GroupBox3.Controls.Add(Me.LblComplete)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.LblBytes)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.lblBytesReceived)
        Me.GroupBox3.Controls.Add(Me.LblTimeout)
        Me.GroupBox3.Controls.Add(Me.chkXmodemType)
        Me.GroupBox3.Controls.Add(Me.CbbDateFormat)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.BtnStartCapture)
        Me.GroupBox3.Controls.Add(Me.BtnConnect)
        Me.GroupBox3.Controls.Add(Me.CbbCOMPorts)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(53, 106)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(397, 208)
        Me.GroupBox3.TabIndex = 43
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Communication"
        '
        'lblP1
        '
        Me.lblP1.AutoSize = True
        Me.lblP1.Location = New System.Drawing.Point(366, 186)
        Me.lblP1.Name = "lblP1"
        Me.lblP1.Size = New System.Drawing.Size(0, 13)
        Me.lblP1.TabIndex = 93
        '
        'CbbBaudRate
        '
        Me.CbbBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbbBaudRate.Enabled = False
        Me.CbbBaudRate.FormattingEnabled = True
        Me.CbbBaudRate.Location = New System.Drawing.Point(34, 44)
        Me.CbbBaudRate.Name = "CbbBaudRate"
        Me.CbbBaudRate.Size = New System.Drawing.Size(75, 21)
        Me.CbbBaudRate.TabIndex = 92
        '
        'LblBattery
        '
        Me.LblBattery.AutoSize = True
        Me.LblBattery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBattery.Location = New System.Drawing.Point(61, 183)
        Me.LblBattery.Name = "LblBattery"
        Me.LblBattery.Size = New System.Drawing.Size(33, 13)
        Me.LblBattery.TabIndex = 91
        Me.LblBattery.Text = "0.0V"
        '
        'LblLabelBattery
        '
        Me.LblLabelBattery.AutoSize = True
        Me.LblLabelBattery.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblLabelBattery.Location = New System.Drawing.Point(8, 183)
        Me.LblLabelBattery.Name = "LblLabelBattery"
        Me.LblLabelBattery.Size = New System.Drawing.Size(47, 13)
        Me.LblLabelBattery.TabIndex = 91
        Me.LblLabelBattery.Text = "Battery"
        '
        'LblCurrentFlash
        '
        Me.LblCurrentFlash.AutoSize = True
        Me.LblCurrentFlash.Location = New System.Drawing.Point(348, 154)
        Me.LblCurrentFlash.Name = "LblCurrentFlash"
        Me.LblCurrentFlash.Size = New System.Drawing.Size(13, 13)
        Me.LblCurrentFlash.TabIndex = 64
        Me.LblCurrentFlash.Text = "0"
        '
        'PgbBytesReceived
        '
        Me.PgbBytesReceived.Location = New System.Drawing.Point(147, 149)
        Me.PgbBytesReceived.MarqueeAnimationSpeed = 1000
        Me.PgbBytesReceived.Maximum = 1000
        Me.PgbBytesReceived.Name = "PgbBytesReceived"
        Me.PgbBytesReceived.Size = New System.Drawing.Size(192, 23)
        Me.PgbBytesReceived.TabIndex = 62
        '
        'LblElapsedTime
        '
        Me.LblElapsedTime.AutoSize = True
        Me.LblElapsedTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblElapsedTime.Location = New System.Drawing.Point(269, 103)
        Me.LblElapsedTime.Name = "LblElapsedTime"
        Me.LblElapsedTime.Size = New System.Drawing.Size(50, 13)
        Me.LblElapsedTime.TabIndex = 61
        Me.LblElapsedTime.Text = "0:00:00"
        Me.LblElapsedTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(144, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 60
        Me.Label5.Text = "Elapsed Time:"
        '
        'LblPacketNo
        '
        Me.LblPacketNo.AutoSize = True
        Me.LblPacketNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPacketNo.Location = New System.Drawing.Point(269, 77)
        Me.LblPacketNo.Name = "LblPacketNo"
        Me.LblPacketNo.Size = New System.Drawing.Size(14, 13)
        Me.LblPacketNo.TabIndex = 58
        Me.LblPacketNo.Text = "0"
        Me.LblPacketNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(144, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 57
        Me.Label4.Text = "Packet#:"
        '
        'lblFilename
        '
        Me.lblFilename.AutoSize = True
        Me.lblFilename.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilename.Location = New System.Drawing.Point(211, 16)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(0, 13)
        Me.lblFilename.TabIndex = 54
        '
        'LblComplete
        '
        Me.LblComplete.AutoSize = True
        Me.LblComplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblComplete.ForeColor = System.Drawing.Color.Red
        Me.LblComplete.Location = New System.Drawing.Point(35, 162)
        Me.LblComplete.Name = "LblComplete"
        Me.LblComplete.Size = New System.Drawing.Size(73, 13)
        Me.LblComplete.TabIndex = 56
        Me.LblComplete.Text = "COMPLETE"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(144, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 53
        Me.Label2.Text = "Filename:"
        '
        'LblBytes
        '
        Me.LblBytes.AutoSize = True
        Me.LblBytes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBytes.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblBytes.Location = New System.Drawing.Point(269, 127)
        Me.LblBytes.Name = "LblBytes"
        Me.LblBytes.Size = New System.Drawing.Size(14, 13)
        Me.LblBytes.TabIndex = 55
        Me.LblBytes.Text = "0"
        Me.LblBytes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(144, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 54
        Me.Label3.Text = "Bytes Received:"
        '
        'lblBytesReceived
        '
        Me.lblBytesReceived.AutoSize = True
        Me.lblBytesReceived.Location = New System.Drawing.Point(176, 140)
        Me.lblBytesReceived.Name = "lblBytesReceived"
        Me.lblBytesReceived.Size = New System.Drawing.Size(0, 13)
        Me.lblBytesReceived.TabIndex = 53
        '
        'LblTimeout
        '
        Me.LblTimeout.AutoSize = True
        Me.LblTimeout.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTimeout.ForeColor = System.Drawing.Color.Red
        Me.LblTimeout.Location = New System.Drawing.Point(35, 149)
        Me.LblTimeout.Name = "LblTimeout"
        Me.LblTimeout.Size = New System.Drawing.Size(63, 13)
        Me.LblTimeout.TabIndex = 46
        Me.LblTimeout.Text = "TIMEOUT"
        Me.LblTimeout.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblTimeout.Visible = False
        '
        'chkXmodemType
        '
        Me.chkXmodemType.AutoSize = True
        Me.chkXmodemType.Checked = True
        Me.chkXmodemType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkXmodemType.Location = New System.Drawing.Point(21, 129)
        Me.chkXmodemType.Name = "chkXmodemType"
        Me.chkXmodemType.Size = New System.Drawing.Size(87, 17)
        Me.chkXmodemType.TabIndex = 45
        Me.chkXmodemType.Text = "XMODEM1K"
        Me.chkXmodemType.UseVisualStyleBackColor = True
        '
        'CbbDateFormat
        '
        Me.CbbDateFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbbDateFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CbbDateFormat.Location = New System.Drawing.Point(249, 42)
        Me.CbbDateFormat.Name = "CbbDateFormat"
        Me.CbbDateFormat.Size = New System.Drawing.Size(98, 21)
        Me.CbbDateFormat.TabIndex = 23
        Me.CbbDateFormat.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(144, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Date Format:"
        '
        'SerialPort1
        '
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        '
        'TmrMsec
        '
        '
        'TmrSeconds
        '
        Me.TmrSeconds.Interval = 1000
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LblPkt)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.LblNakCount)
        Me.GroupBox2.Controls.Add(Me.LblACK)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(53, 402)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(405, 43)
        Me.GroupBox2.TabIndex = 96
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Debug"
        '
        'LblPkt
        '
        Me.LblPkt.AutoSize = True
        Me.LblPkt.Location = New System.Drawing.Point(362, 16)
        Me.LblPkt.Name = "LblPkt"
        Me.LblPkt.Size = New System.Drawing.Size(13, 13)
        Me.LblPkt.TabIndex = 95
        Me.LblPkt.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(288, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(41, 13)
        Me.Label10.TabIndex = 94
        Me.Label10.Text = "Packet"
        '
        'LblNakCount
        '
        Me.LblNakCount.AutoSize = True
        Me.LblNakCount.Location = New System.Drawing.Point(104, 16)
        Me.LblNakCount.Name = "LblNakCount"
        Me.LblNakCount.Size = New System.Drawing.Size(13, 13)
        Me.LblNakCount.TabIndex = 53
        Me.LblNakCount.Text = "0"
        '
        'LblACK
        '
        Me.LblACK.AutoSize = True
        Me.LblACK.Location = New System.Drawing.Point(242, 16)
        Me.LblACK.Name = "LblACK"
        Me.LblACK.Size = New System.Drawing.Size(13, 13)
        Me.LblACK.TabIndex = 93
        Me.LblACK.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 91
        Me.Label7.Text = "NAK Count"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(150, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 13)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "ACK Count"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(53, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(397, 87)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 97
        Me.PictureBox1.TabStop = False
        '
        'grpUNITS
        '
        Me.grpUNITS.Controls.Add(Me.grpFlow)
        Me.grpUNITS.Controls.Add(Me.grpPressure)
        Me.grpUNITS.Controls.Add(Me.grpTemperatureUnits)
        Me.grpUNITS.Location = New System.Drawing.Point(15, 320)
        Me.grpUNITS.Name = "grpUNITS"
        Me.grpUNITS.Size = New System.Drawing.Size(470, 76)
        Me.grpUNITS.TabIndex = 98
        Me.grpUNITS.TabStop = False
        Me.grpUNITS.Text = "Units"
        '
        'grpFlow
        '
        Me.grpFlow.Controls.Add(Me.Label6)
        Me.grpFlow.Controls.Add(Me.rdoM3)
        Me.grpFlow.Controls.Add(Me.rdoGallons)
        Me.grpFlow.Controls.Add(Me.rdoLiters)
        Me.grpFlow.Location = New System.Drawing.Point(291, 19)
        Me.grpFlow.Name = "grpFlow"
        Me.grpFlow.Size = New System.Drawing.Size(173, 51)
        Me.grpFlow.TabIndex = 2
        Me.grpFlow.TabStop = False
        Me.grpFlow.Text = "Flow"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial Narrow", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(154, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(11, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "3"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdoM3
        '
        Me.rdoM3.AutoSize = True
        Me.rdoM3.Location = New System.Drawing.Point(128, 19)
        Me.rdoM3.Name = "rdoM3"
        Me.rdoM3.Size = New System.Drawing.Size(33, 17)
        Me.rdoM3.TabIndex = 2
        Me.rdoM3.TabStop = True
        Me.rdoM3.Text = "m"
        Me.rdoM3.UseVisualStyleBackColor = True
        '
        'rdoGallons
        '
        Me.rdoGallons.AutoSize = True
        Me.rdoGallons.Location = New System.Drawing.Point(54, 20)
        Me.rdoGallons.Name = "rdoGallons"
        Me.rdoGallons.Size = New System.Drawing.Size(73, 17)
        Me.rdoGallons.TabIndex = 1
        Me.rdoGallons.TabStop = True
        Me.rdoGallons.Text = "US Gallon"
        Me.rdoGallons.UseVisualStyleBackColor = True
        '
        'rdoLiters
        '
        Me.rdoLiters.AutoSize = True
        Me.rdoLiters.Location = New System.Drawing.Point(6, 20)
        Me.rdoLiters.Name = "rdoLiters"
        Me.rdoLiters.Size = New System.Drawing.Size(50, 17)
        Me.rdoLiters.TabIndex = 0
        Me.rdoLiters.TabStop = True
        Me.rdoLiters.Text = "Liters"
        Me.rdoLiters.UseVisualStyleBackColor = True
        '
        'grpPressure
        '
        Me.grpPressure.Controls.Add(Me.rdoPSI)
        Me.grpPressure.Controls.Add(Me.rdoBar)
        Me.grpPressure.Location = New System.Drawing.Point(6, 19)
        Me.grpPressure.Name = "grpPressure"
        Me.grpPressure.Size = New System.Drawing.Size(113, 51)
        Me.grpPressure.TabIndex = 1
        Me.grpPressure.TabStop = False
        Me.grpPressure.Text = "Pressure"
        '
        'rdoPSI
        '
        Me.rdoPSI.AutoSize = True
        Me.rdoPSI.Location = New System.Drawing.Point(67, 19)
        Me.rdoPSI.Name = "rdoPSI"
        Me.rdoPSI.Size = New System.Drawing.Size(42, 17)
        Me.rdoPSI.TabIndex = 1
        Me.rdoPSI.TabStop = True
        Me.rdoPSI.Text = "PSI"
        Me.rdoPSI.UseVisualStyleBackColor = True
        '
        'rdoBar
        '
        Me.rdoBar.AutoSize = True
        Me.rdoBar.Location = New System.Drawing.Point(11, 20)
        Me.rdoBar.Name = "rdoBar"
        Me.rdoBar.Size = New System.Drawing.Size(55, 17)
        Me.rdoBar.TabIndex = 0
        Me.rdoBar.TabStop = True
        Me.rdoBar.Text = "BARG"
        Me.rdoBar.UseVisualStyleBackColor = True
        '
        'grpTemperatureUnits
        '
        Me.grpTemperatureUnits.Controls.Add(Me.rdoFarenheit)
        Me.grpTemperatureUnits.Controls.Add(Me.rdoCelcius)
        Me.grpTemperatureUnits.Location = New System.Drawing.Point(125, 19)
        Me.grpTemperatureUnits.Name = "grpTemperatureUnits"
        Me.grpTemperatureUnits.Size = New System.Drawing.Size(155, 51)
        Me.grpTemperatureUnits.TabIndex = 0
        Me.grpTemperatureUnits.TabStop = False
        Me.grpTemperatureUnits.Text = "Temperature"
        '
        'rdoFarenheit
        '
        Me.rdoFarenheit.AutoSize = True
        Me.rdoFarenheit.Location = New System.Drawing.Point(82, 19)
        Me.rdoFarenheit.Name = "rdoFarenheit"
        Me.rdoFarenheit.Size = New System.Drawing.Size(69, 17)
        Me.rdoFarenheit.TabIndex = 1
        Me.rdoFarenheit.TabStop = True
        Me.rdoFarenheit.Text = "Farenheit"
        Me.rdoFarenheit.UseVisualStyleBackColor = True
        '
        'rdoCelcius
        '
        Me.rdoCelcius.AutoSize = True
        Me.rdoCelcius.Location = New System.Drawing.Point(17, 20)
        Me.rdoCelcius.Name = "rdoCelcius"
        Me.rdoCelcius.Size = New System.Drawing.Size(59, 17)
        Me.rdoCelcius.TabIndex = 0
        Me.rdoCelcius.TabStop = True
        Me.rdoCelcius.Text = "Celcius"
        Me.rdoCelcius.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(53, 451)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(397, 58)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 99
        Me.PictureBox2.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 515)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.grpUNITS)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "RALLATO 6002_3102_C04 LOOP UNL"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpUNITS.ResumeLayout(False)
        Me.grpFlow.ResumeLayout(False)
        Me.grpFlow.PerformLayout()
        Me.grpPressure.ResumeLayout(False)
        Me.grpPressure.PerformLayout()
        Me.grpTemperatureUnits.ResumeLayout(False)
        Me.grpTemperatureUnits.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents CbbCOMPorts As System.Windows.Forms.ComboBox
    Friend WithEvents BtnConnect As System.Windows.Forms.Button
    Friend WithEvents BtnStartCapture As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TmrMsec As System.Windows.Forms.Timer
    Friend WithEvents CbbDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents chkXmodemType As System.Windows.Forms.CheckBox
    Friend WithEvents LblTimeout As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblBytesReceived As System.Windows.Forms.Label
    Friend WithEvents LblBytes As System.Windows.Forms.Label
    Friend WithEvents LblComplete As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents LblPacketNo As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TmrSeconds As System.Windows.Forms.Timer
    Friend WithEvents PgbBytesReceived As System.Windows.Forms.ProgressBar
    Friend WithEvents LblCurrentFlash As System.Windows.Forms.Label
    Friend WithEvents LblBattery As System.Windows.Forms.Label
    Friend WithEvents LblLabelBattery As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents CbbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LblPkt As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LblNakCount As System.Windows.Forms.Label
    Friend WithEvents LblACK As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblP1 As System.Windows.Forms.Label
    Friend WithEvents grpUNITS As System.Windows.Forms.GroupBox
    Friend WithEvents grpTemperatureUnits As System.Windows.Forms.GroupBox
    Friend WithEvents rdoFarenheit As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCelcius As System.Windows.Forms.RadioButton
    Friend WithEvents grpPressure As System.Windows.Forms.GroupBox
    Friend WithEvents rdoBar As System.Windows.Forms.RadioButton
    Friend WithEvents grpFlow As System.Windows.Forms.GroupBox
    Friend WithEvents rdoM3 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGallons As System.Windows.Forms.RadioButton
    Friend WithEvents rdoLiters As System.Windows.Forms.RadioButton
    Friend WithEvents rdoPSI As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox

End Class
