Imports Xunit

''' <summary>
''' One test's serial line (a socat pty pair, the program's end at /dev/ttyUSB0), the logger stand-in
''' on its other end when records are given, and Form1 shown as the program shows it. A timer answers
''' the folder dialog with a new folder, and closes any other window that opens (a MsgBox), keeping
''' its type in Messages.
''' </summary>
Friend NotInheritable Class Bench
    Implements IDisposable

    Public Const Port = "/dev/ttyUSB0"
    Const Hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
    Public ReadOnly Form As New Form1()
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "loopunload-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly LoggerEnd As String = Folder & ".tty"
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly loggerOutput As New Text.StringBuilder()
    Private ReadOnly line, logger As Process
    Private WithEvents Answerer As New Timer() With {.Interval = 50}

    Public Sub New(Optional records As String() = Nothing, Optional loggerOptions As String = "")
        IO.Directory.CreateDirectory(Folder)
        line = Process.Start("socat", $"pty,raw,echo=0,link={Port} pty,raw,echo=0,link={LoggerEnd}")
        Pump(Function() IO.File.Exists(Port) AndAlso IO.File.Exists(LoggerEnd))
        If records IsNot Nothing Then
            IO.File.WriteAllLines(Folder & ".txt", records)
            Dim root = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
            logger = Process.Start(New ProcessStartInfo("mono", $"""{root}/stubs/Logger/bin/Debug/net48/Logger.exe"" {LoggerEnd} {Folder}.txt {loggerOptions}") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            AddHandler logger.OutputDataReceived, Sub(s, e)
                                                      SyncLock loggerOutput
                                                          loggerOutput.AppendLine(e.Data)
                                                      End SyncLock
                                                  End Sub
            logger.BeginOutputReadLine()
            Pump(Function() LoggerLog.Contains("waiting"))
        End If
        Form.Show()
        Answerer.Start()
    End Sub

    Public ReadOnly Property LoggerLog As String
        Get
            SyncLock loggerOutput
                Return loggerOutput.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Runs the form's messages until done() holds; False if it does not within the time.</summary>
    Public Shared Function Pump(done As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(seconds)
        Do Until done()
            If DateTime.Now > deadline Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(2)
        Loop
        Return True
    End Function

    Private Sub Answer() Handles Answerer.Tick
        For Each open In Application.OpenForms.Cast(Of Form)().ToArray()
            If open.Text = "Browse For Folder" Then
                Form.FolderBrowserDialog1.SelectedPath = Folder
                open.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            ElseIf open IsNot Form Then
                Messages.Add(open.GetType().Name & " " & open.Text)
                open.Close()
            End If
        Next
    End Sub

    ''' <summary>The click on the port list, which fills it.</summary>
    Public Sub ListPorts()
        GetType(Control).GetMethod("OnClick", Hidden).Invoke(Form.CbbCOMPorts, {EventArgs.Empty})
    End Sub

    Public Sub Connect()
        ListPorts()
        Form.CbbCOMPorts.SelectedItem = Port
        Form.BtnConnect.PerformClick()
    End Sub

    ''' <summary>Connects, captures until COMPLETE and returns the file's rows.</summary>
    Public Function Capture() As String()
        Connect()
        Form.BtnStartCapture.PerformClick()
        Assert.True(Pump(Function() Form.LblComplete.Text = "COMPLETE"), "no COMPLETE; the logger said:" & vbLf & LoggerLog)
        Assert.Empty(Messages)
        Return Rows()
    End Function

    Private Function Rows() As String()
        Return IO.File.ReadAllText(IO.Directory.GetFiles(Folder, "*.csv").Single()).Split({vbCr}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Public Property Field(name As String) As Object
        Get
            Return GetType(Form1).GetField(name, Hidden).GetValue(Form)
        End Get
        Set(value As Object)
            GetType(Form1).GetField(name, Hidden).SetValue(Form, value)
        End Set
    End Property

    ''' <summary>True once the CSV file's writer is closed (a closed StreamWriter has no stream).</summary>
    Public ReadOnly Property FileClosed As Boolean
        Get
            Return CType(Field("filewriter"), IO.StreamWriter).BaseStream Is Nothing
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Answerer.Stop()
        If Not Form.IsDisposed Then Form.Close()
        Pump(Function() Not Form.SerialPort1.IsOpen, 5)
        If logger IsNot Nothing AndAlso Not logger.HasExited Then logger.Kill()
        ' SIGTERM, so that socat removes its links.
        Process.Start("kill", line.Id.ToString()).WaitForExit()
        line.WaitForExit()
        IO.File.Delete(Folder & ".txt")
        IO.Directory.Delete(Folder, True)
    End Sub
End Class
