' Receives logged sensor data from a device over a serial port using XMODEM with a CRC-16 check,
' and writes the readings to a CSV file. Bytes arrive on the port's event thread in DataReceived,
' which appends them to a shared receive buffer and hands over to HandleReceivedBytes on the UI
' thread. HandleReceivedBytes checks each block, replies with ACK or NAK, and passes new blocks to
' Process_packet. Process_packet splits each block into 16-byte records: it updates the header
' labels, or builds up pressure, temperature and flow readings until a record marks the end of a
' sample and a CSV row is written. TmrMsec resends the start request or the last reply, and ends
' the capture after repeated silence or a cancel, while TmrSeconds shows elapsed time. The port
' must be connected before BtnStartCapture can start a capture, which also fixes the block size.
Imports System.IO.Ports

Public Class Form1
    '6002 Serial
    Private fileopen As Boolean
    ''' <summary>
    ''' Set by the Stop button. While True, HandleReceivedBytes sends no ACK or NAK, and TmrMsec
    ''' sends CAN on its next tick and ends the capture on the tick after that.
    ''' </summary>
    Private cancel As Boolean
    ''' <summary>
    ''' Set when a capture starts; until then DataReceived drops every incoming byte instead of
    ''' buffering it.
    ''' </summary>
    Private started As Boolean
    ''' <summary>
    ''' Parameterless signature used with Control.Invoke to run HandleReceivedBytes on the UI
    ''' thread.
    ''' </summary>
    Public Delegate Sub myDelegate()
    ''' <summary>
    ''' True from the start request until the first complete block arrives. It tells TmrMsec to
    ''' repeat the request, and tells HandleReceivedBytes to zero the counters and start the
    ''' elapsed-time clock on the first block.
    ''' </summary>
    Private sent_C As Boolean
    ''' <summary>
    ''' These two flags record which reply byte TmrMsec repeats when the device goes quiet: ACK when
    ''' sent_ack is set, NAK when sent_nak is set.
    ''' </summary>
    Private sent_ack As Boolean
    Private sent_nak As Boolean
    ''' <summary>
    ''' Alternates across the two TmrMsec ticks of a cancel: the first tick sends CAN and sets it,
    ''' and the second clears it and stops the capture.
    ''' </summary>
    Private sent_CAN As Boolean
    Private timeout As Boolean
    ''' <summary>
    ''' Valid only while fileopen is True.
    ''' </summary>
    Private filewriter As System.IO.StreamWriter
    Private filename As String
    Private full_filename As String
    Private results As DialogResult
    Private WithEvents Serialport As SerialPort
    ''' <summary>
    ''' Holds 4097 bytes (indexes 0 to 4096). The serial event thread appends at rxcount, and the UI
    ''' thread parses from index 0. Bytes 1 and 2 hold the block number and its complement, data
    ''' starts at index 3, and the last two bytes are the CRC.
    ''' </summary>
    Private ReadOnly rxbuffer(4096) As Byte
    ''' <summary>
    ''' Number of bytes of the current block received so far. It is reset after each complete block,
    ''' after an EOT, when the count runs past the block length, and on each reply-timer resend.
    ''' </summary>
    Private rxcount As Integer
    ''' <summary>
    ''' Total block length in bytes, chosen when the start request is sent: 133 (3 header, 128 data,
    ''' 2 CRC) or 1029 (3 header, 1024 data, 2 CRC).
    ''' </summary>
    Private xmodem_size As Integer
    Private nak_count As Integer
    Private ack_count As Integer
    ''' <summary>
    ''' Count of distinct blocks accepted in this capture. Its low 8 bits are compared against each
    ''' block number to spot resends.
    ''' </summary>
    Private packet_number As UInt32
    ''' <summary>
    ''' Sum of data bytes in accepted blocks, 128 or 1024 per block; this is the numerator of the
    ''' progress bar.
    ''' </summary>
    Private bytes_received As UInt32
    ''' <summary>
    ''' Set from each header record by Decode_header, and 0 until one is seen.
    ''' </summary>
    Private current_flash_address As UInt32
    Private elapsed_time As Double
    Private punits, tunits, memov, eflashov As Boolean
    Private eflashbits1, eflashbits2 As Byte
    ''' <summary>
    ''' Remaining resends before TmrMsec gives up. It is reloaded to 16 at start, on every block
    ''' (good or bad) and on EOT.
    ''' </summary>
    Private retries As Byte
    ''' <summary>
    ''' Channel mask of the last column header written, so a new header line appears only when the
    ''' set of channels changes.
    ''' </summary>
    Private last_enables As Byte
    ''' <summary>
    ''' Bit mask of channels seen in the current sample: bits 0 to 3 for pressure/temperature
    ''' channels 1 to 4, bit 4 for flow 1 and bit 5 for flow 2. It is built up across records and
    ''' cleared after each row.
    ''' </summary>
    Private enables As Byte
    ''' <summary>
    ''' Per-channel flags taken from the same records. Bits 0 to 3 replace the pressure and
    ''' temperature of channels 1 to 4 with dashes, bit 6 does so for flow 1 and bit 7 for flow 2.
    ''' It is cleared together with enables.
    ''' </summary>
    Private status As Byte
    Private p1, p2, t1, t2, f1, f2 As Single
    Private sum1, sum2 As Double
    Private date_string, time_string As String
    ''' <summary>
    ''' Last formatted reading per channel. These persist across records, so a single row can
    ''' combine values decoded from several records.
    ''' </summary>
    Private p1string, p2string, p3string, p4string As String
    Private t1string, t2string, t3string, t4string As String
    Private f1string As String
    Private f2string As String
    Private total1string As String
    Private total2string As String
    Private flow_units As Byte

    ''' <summary>
    ''' Closes the file first so buffered rows reach disk, then closes the port on a worker thread.
    ''' Running Close on the UI thread could wait on a DataReceived handler that is itself blocked
    ''' in Invoke waiting for the UI thread.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If fileopen Then
            filewriter.Close()
        End If
        If SerialPort1.IsOpen Then
            Try
                Dim thread As New Threading.Thread(AddressOf Closeserialport)
                thread.Start()
                CbbCOMPorts.Enabled = True
                CbbBaudRate.Enabled = False
                BtnConnect.Text = "Connect"
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the initial state. The connect button stays disabled until CbbCOMPorts_Click fills the
    ''' port list.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnConnect.Enabled = False
        fileopen = False
        BtnStartCapture.Enabled = False
        cancel = False
        sent_C = False
        sent_ack = False
        sent_nak = False
        timeout = False
        started = False
        sent_CAN = False
        nak_count = 0
        ack_count = 0
        CbbDateFormat.Enabled = True
        CbbDateFormat.Items.Add("MM/DD/YY")
        CbbDateFormat.Items.Add("DD/MM/YY")
        CbbDateFormat.Items.Add("YY/MM/DD")
        CbbDateFormat.SelectedIndex = 0
        CbbBaudRate.Enabled = False
        ' The order of these items must match the baud_rate array in BtnConnect_Click, which is
        ' indexed by SelectedIndex.
        CbbBaudRate.Items.Add(115200)
        CbbBaudRate.Items.Add(57600)
        CbbBaudRate.Items.Add(38400)
        CbbBaudRate.Items.Add(19200)
        CbbBaudRate.Items.Add(9600)
        CbbBaudRate.SelectedIndex = 0

        LblBytes.Text = ""
        LblComplete.Text = ""
        LblElapsedTime.Text = ""
        LblPacketNo.Text = ""

        ' These radio buttons decide the units used both for converting readings in Process_packet
        ' and for the column labels.
        rdoPSI.Checked = True
        rdoFarenheit.Checked = True
        rdoGallons.Checked = True
        LblCurrentFlash.Visible = False
        current_flash_address = 0
        bytes_received = 0
        packet_number = 0
        rxcount = 0
    End Sub

    ''' <summary>
    ''' Refills the list from the ports present each time the box is clicked. With no ports, setting
    ''' SelectedIndex to 0 on an empty list throws, so the catch shows the message and the connect
    ''' button and baud list stay as they were.
    ''' </summary>
    Private Sub CbbCOMPorts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CbbCOMPorts.Click
        CbbCOMPorts.Items.Clear()
        Try
            For x As Integer = 0 To My.Computer.Ports.SerialPortNames.Count - 1
                CbbCOMPorts.Items.Add(My.Computer.Ports.SerialPortNames(x))
            Next
            CbbCOMPorts.SelectedIndex = 0
            BtnConnect.Enabled = True
            CbbBaudRate.Enabled = True
        Catch ex As Exception
            MsgBox("No COM ports available")
        End Try
    End Sub

    ''' <summary>
    ''' Acts as Connect or Disconnect depending on its caption. Both paths first clear counters and
    ''' labels and stop TmrMsec, so no retry fires against a port that is changing.
    ''' </summary>
    Private Sub BtnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnect.Click
        Dim baud_rate() As Integer
        ' Same order as the items added to CbbBaudRate in Form1_Load, so index 0 is 115200.
        baud_rate = New Integer(4) {115200, 57600, 38400, 19200, 9600}

        bytes_received = 0
        elapsed_time = 0
        packet_number = 0
        rxcount = 0

        LblPacketNo.Text = ""
        LblElapsedTime.Text = ""
        LblBytes.Text = ""
        LblCurrentFlash.Text = ""
        LblComplete.Text = ""
        PgbBytesReceived.Value = 0
        LblCurrentFlash.Text = ""

        TmrMsec.Stop()
        Dim baud = baud_rate(CbbBaudRate.SelectedIndex)
        If BtnConnect.Text = "Connect" Then
            'if port open, close it
            If SerialPort1.IsOpen Then
                Try
                    Dim thread As New Threading.Thread(AddressOf Closeserialport)
                    thread.Start()
                    CbbCOMPorts.Enabled = True
                    BtnConnect.Text = "Connect"
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If

            'configure and open COM Port
            Try
                ' Framing is 8 data bits, no parity and one stop bit at the chosen baud rate.
                With SerialPort1
                    .PortName = CbbCOMPorts.Text
                    .BaudRate = baud
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .NewLine = vbCrLf
                End With
                SerialPort1.Open()
                CbbCOMPorts.Enabled = False
                CbbBaudRate.Enabled = False
                BtnConnect.Text = "Disconnect"
                BtnStartCapture.Enabled = True
                ' Clearing enables and status keeps a half-built sample from an earlier session
                ' out of the first row.
                rxcount = 0
                enables = 0
                status = 0
            Catch ex As Exception
                MsgBox("Problem connecting to COM port" & ex.Message)
            End Try
        Else    'disconnect
            ' StopCapture closes the file before the port is closed.
            StopCapture()
            Try
                Dim thread As New Threading.Thread(AddressOf Closeserialport)
                thread.Start()
                CbbCOMPorts.Enabled = True
                CbbBaudRate.Enabled = True
                BtnConnect.Text = "Connect"
                BtnStartCapture.Enabled = False
                LblTimeout.Visible = False
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Every caller runs this on a separate thread rather than on the UI thread.
    ''' </summary>
    Private Sub Closeserialport()
        SerialPort1.Close()
    End Sub

    ''' <summary>
    ''' Runs on the serial port's event thread, not the UI thread. Before a capture starts it drains
    ''' and drops input; during a capture it appends up to 1500 bytes to rxbuffer and then hands
    ''' over to the UI thread.
    ''' </summary>
    Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        ' Incoming data makes ACK the reply that TmrMsec would repeat, unless the last reply was a
        ' NAK.
        sent_ack = Not sent_nak
        Try
            If Not started Then
                rxcount = 0
                SerialPort1.DiscardInBuffer()
            Else
                ' Reads at offset rxcount. HandleReceivedBytes clears rxcount once it reaches or
                ' passes a full packet, so the offset stays at most 1028. 1028 + 1500 fits in the
                ' 4097-byte buffer.
                rxcount += SerialPort1.Read(rxbuffer, rxcount, 1500)
                ' Invoke blocks until HandleReceivedBytes has run on the UI thread. It therefore
                ' always sees rxcount after this read, and the next read sees any reset it made.
                Label2.Invoke(New myDelegate(AddressOf HandleReceivedBytes))
            End If
        Catch ex As Exception
            MsgBox("Data receive event error. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one to elapsed_time on each tick and shows it as seconds past midnight in HH:mm:ss
    ''' form; for example, 3725 becomes 01:02:05.
    ''' </summary>
    Private Sub TmrSeconds_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrSeconds.Tick
        elapsed_time += 1
        LblElapsedTime.Text = (Format(DateAdd("s", elapsed_time, "00:00:00"), "HH:mm:ss"))
    End Sub

    ''' <summary>
    ''' CRC-16 with polynomial 0x1021 and initial value 0, the check used by XMODEM-CRC. It covers
    ''' only the data bytes, indexes 3 through xmodem_size - 3 (128 or 1024 bytes), skipping the
    ''' three header bytes and the two CRC bytes.
    ''' </summary>
    Public Function Calc_Checksum() As UInt16
        Dim i, j As UInt16
        Dim crc16 As UInt16 = 0
        Dim temp16 As UInt16
        For i = 3 To xmodem_size - 3
            temp16 = rxbuffer(i)
            temp16 = temp16 << 8
            crc16 = crc16 Xor temp16
            For j = 1 To 8
                ' The top bit is tested before the shift because shifting a UInt16 drops it; when
                ' that bit was set, the polynomial is XORed back in.
                If crc16 And &H8000 Then
                    crc16 = crc16 << 1
                    crc16 = crc16 Xor &H1021
                Else
                    crc16 = crc16 << 1
                End If
            Next j
        Next i
        Return crc16
    End Function

    ''' <summary>
    ''' Runs on the UI thread through Invoke after each read. It acts only when rxcount equals the
    ''' block length or is exactly 1; any other count is a partial block, left to grow on the next
    ''' read.
    ''' </summary>
    Public Sub HandleReceivedBytes()
        Dim crc As UInt16
        Dim percent_complete As Single
        Try
            'debug
            If rxcount > xmodem_size Then
                rxcount = 0
            End If
            If rxcount = xmodem_size Then   'complete xmodem packet received
                TmrMsec.Stop()
                ' The first block after the start request zeroes the counters and starts the
                ' elapsed-time clock.
                If sent_C Then
                    sent_C = False
                    packet_number = 0
                    elapsed_time = 0
                    TmrSeconds.Start()
                End If

                ' The CRC is sent high byte first in the last two bytes of the block.
                crc = rxbuffer(xmodem_size - 2)
                crc = crc << 8
                crc = crc + rxbuffer(xmodem_size - 1)
                ' A block is good when byte 1 equals the bitwise complement of byte 2 and the
                ' received CRC matches the one computed over the data.
                If rxbuffer(1) = Not rxbuffer(2) And crc = Calc_Checksum() Then
                    ' A block numbered as the last good one is the logger's resend after a lost ACK:
                    ' it is acknowledged again below, but not counted or decoded a second time.
                    If packet_number = 0 Or rxbuffer(1) <> (packet_number And &HFF) Then
                        packet_number += 1
                        ' rxcount - 5 is the data length: 133 - 5 = 128, or 1029 - 5 = 1024.
                        bytes_received += (rxcount - 5)
                        LblBytes.Text = bytes_received
                        LblPacketNo.Text = packet_number
                        LblPkt.Text = packet_number

                        Process_packet()

                        ' Progress is in tenths of a percent of the device's current flash
                        ' address, capped at 1000; for example, 51200 bytes of 204800 gives 250.
                        ' If no header has been seen the address is 0, the Single division gives
                        ' infinity, and the cap applies.
                        percent_complete = bytes_received
                        percent_complete /= current_flash_address
                        percent_complete *= 1000
                        If (percent_complete > 1000) Then
                            percent_complete = 1000
                        End If
                        PgbBytesReceived.Value = percent_complete
                    End If
                    ' Every good block, new or resent, is acknowledged. The reply timer is rearmed
                    ' at 2 seconds so the ACK is sent again if the device stays silent.
                    rxcount = 0
                    TmrMsec.Interval = 2000
                    If Not cancel Then
                        Threading.Thread.Sleep(2)
                        sent_nak = False
                        ' Each answered block restores the full retry budget for TmrMsec.
                        retries = 16 '$$$$$ temp increase number of retries
                        ack_count += 1
                        LblACK.Text = ack_count
                        SerialPort1.Write(Chr(6))
                        sent_ack = True
                    End If
                    TmrMsec.Start()
                Else
                    ' A bad block is dropped and answered with NAK so the device sends it again;
                    ' the timer repeats the NAK if nothing follows.
                    rxcount = 0
                    TmrMsec.Interval = 2000
                    If Not cancel Then
                        Threading.Thread.Sleep(2)
                        sent_nak = True
                        sent_ack = False
                        retries = 16 '$$$$temp increase number of retries
                        nak_count += 1
                        LblNakCount.Text = nak_count
                        SerialPort1.Write(Chr(21))
                    End If
                    TmrMsec.Start()
                End If
            ElseIf rxcount = 1 Then
                ' EOT (4) is acknowledged, and a 1-second timer then repeats the ACK until the
                ' device answers or the retries run out.
                If rxbuffer(0) = 4 Then
                    sent_ack = Not sent_nak
                    TmrMsec.Stop()
                    retries = 16
                    TmrMsec.Interval = 1000
                    TmrMsec.Start()
                    rxcount = 0
                    SerialPort1.DiscardInBuffer()
                    sent_ack = True
                    SerialPort1.Write(Chr(6))
                ElseIf rxbuffer(0) = 23 Then
                    TmrMsec.Stop()
                    SerialPort1.Write(Chr(6))
                    TmrSeconds.Stop()
                    PgbBytesReceived.Value = 0
                    LblComplete.Text = "COMPLETE"
                    If fileopen Then
                        filewriter.Close()
                        fileopen = False
                    End If
                    BtnStartCapture.Text = "Start Data Capture"
                End If
            End If
        Catch ex As Exception
            MsgBox("Data receive delegate error. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the data of one accepted block as 16-byte records starting at index 3, so a 128-byte
    ''' block holds 8 records and a 1024-byte block holds 64. Bits in each record's first bytes
    ''' select its kind. The Array.Reverse calls leave bytes swapped inside rxbuffer, and nothing
    ''' reads them again after this pass.
    ''' </summary>
    Private Sub Process_packet()
        Dim temp16, date_word As UInt16
        Dim i As UInt16
        Dim bits As UInt32
        Dim num_hours, num_minutes, num_seconds As Byte
        Dim day, month, year As Byte
        Dim line As String
        line = ""

        i = 3
        ' The loop stops before the two CRC bytes; setting i to xmodem_size below also ends it
        ' early.
        Do While i < xmodem_size - 2
            'delay header is last packet before next sample
            If rxbuffer(i) And &H80 Then
                i = xmodem_size
            Else
                'data header is last packet in sample
                If rxbuffer(i + 4) And &H80 Then
                    Decode_header(i)
                Else
                    'continue header is second to last packet in sample
                    'data and timestamp is last packet in sample
                    If rxbuffer(i + 3) And &H80 Then
                        If rxbuffer(i) And &H40 Then
                            ' Bit 1 of byte 0 becomes enables bit 5, and bit 3 becomes status bit
                            ' 7; each target bit is cleared first.
                            enables = enables And Not &H20  '$$$clear enable flow2$$$
                            enables = enables Or ((rxbuffer(i) And &H2) << 4) '$$$enable flow2 based on present flow data$$$
                            status = status And Not &H80 ' $$$ clear sensor_changed_flow2 status $$$
                            status = status Or ((rxbuffer(i) And &H8) << 4)
                            If (enables And &H20) Then
                                If status And &H80 Then
                                    f2string = "----"
                                    total2string = "----"
                                Else
                                    ' Reversed in place so that BitConverter, which reads
                                    ' little-endian on this platform, yields the big-endian rate.
                                    ' For example, raw 2500 gives 2.500 L/min, or 0.660 gal/min
                                    ' when gallons is selected.
                                    Array.Reverse(rxbuffer, i + 12, 4)
                                    bits = BitConverter.ToUInt32(rxbuffer, i + 12)
                                    f2 = bits
                                    f2 /= 1000
                                    f2 = ConvertFlow(f2)
                                    f2string = Format(f2, "0.000")

                                    ' The total is the 32-bit whole part plus the 16-bit part
                                    ' divided by 1000; for example, 12 and 500 give 12.5 L, or
                                    ' 3.302 gal.
                                    Array.Reverse(rxbuffer, i + 6, 2)
                                    temp16 = BitConverter.ToInt16(rxbuffer, i + 6)
                                    sum2 = temp16
                                    sum2 /= 1000
                                    Array.Reverse(rxbuffer, i + 8, 4)
                                    sum2 += BitConverter.ToInt32(rxbuffer, i + 8)
                                    sum2 = ConvertFlow(sum2)
                                    total2string = Format(sum2, "0.000")
                                End If

                                line = line & "," & f2string
                                line = line & "," & total2string
                            End If
                        Else
                            ' Flow 1 uses bit 0 of byte 0 for enables bit 4 and bit 2 for status
                            ' bit 6; 239 and &HBF clear exactly those two bits first.
                            enables = enables And 239 '$$$ clear enable flow1 $$$
                            enables = enables Or ((rxbuffer(i) And &H1) << 4) ' $$$enable flow1 based on present flow data
                            status = status And &HBF 'clear sensor_changed_flow1 status
                            status = status Or ((rxbuffer(i) And &H4) << 4)
                            If enables And &H10 Then
                                If (status And &H40) Then
                                    f1string = "----"
                                    total1string = "----"
                                Else
                                    Array.Reverse(rxbuffer, i + 12, 4)
                                    bits = BitConverter.ToUInt32(rxbuffer, i + 12)
                                    f1 = bits
                                    f1 /= 1000
                                    f1 = ConvertFlow(f1)
                                    f1string = Format(f1, "0.000")

                                    Array.Reverse(rxbuffer, i + 6, 2)
                                    sum1 = BitConverter.ToUInt16(rxbuffer, i + 6) '16 bit sample counter
                                    sum1 /= 1000
                                    Array.Reverse(rxbuffer, i + 8, 4)
                                    sum1 += BitConverter.ToInt32(rxbuffer, i + 8)
                                    sum1 = ConvertFlow(sum1)
                                    total1string = Format(sum1, "0.000")
                                End If

                                line = line & "," & f1string
                                line = line & "," & total1string
                            End If
                        End If

                        ' Flow records keep seconds in byte 5, whereas pressure records use byte 8
                        ' because their bytes 5 to 7 hold a pressure.
                        num_hours = rxbuffer(i + 3) And &H1F
                        num_minutes = rxbuffer(i + 4) And &H3F
                        num_seconds = rxbuffer(i + 5) And &H3F

                        ' The date word is bytes 1 and 2, high byte first; it is split into day,
                        ' month and year only when the row is written.
                        date_word = rxbuffer(i + 1)
                        date_word = date_word << 8
                        date_word = date_word + rxbuffer(i + 2)
                    Else
                        ' This is a pressure/temperature record. With bit 6 of byte 0 set it
                        ' covers channels 3 and 4, otherwise channels 1 and 2. Bits 2-3 (or 0-1)
                        ' of byte 0 go into enables, and its bits 4-5 are shifted down into status
                        ' bits 2-3 (or 0-1).
                        If rxbuffer(i) And &H40 Then
                            enables = enables And Not &HC
                            enables = enables Or (rxbuffer(i) And &HC)
                            status = status And Not &HC
                            status = status Or (rxbuffer(i) And &H30) >> 2
                        Else
                            enables = enables And Not &H3
                            enables = enables Or (rxbuffer(i) And &H3)
                            status = status And Not &H3
                            status = status Or (rxbuffer(i) And &H30) >> 4
                        End If
                        date_word = rxbuffer(i + 1)
                        date_word = date_word << 8
                        date_word = date_word + rxbuffer(i + 2)

                        ' Layout: bytes 1-2 date, 3-4 hour and minute, 5-7 first pressure, 8
                        ' seconds, 9-11 second pressure, 12-13 first temperature, 14-15 second
                        ' temperature, with multi-byte fields high byte first.
                        num_hours = rxbuffer(i + 3) And &H1F
                        num_minutes = rxbuffer(i + 4) And &H3F
                        num_seconds = rxbuffer(i + 8) And &H3F

                        'get numbers from both command type and status
                        'iff flag p3(or p1) and cmd p&t bit are both zero or
                        ' flag p4(or p2) and header p&t bit are both zero then add direct reading from cmd p&t bit
                        If (((((rxbuffer(i) And &H40) <> 0) And (status And &H4)) Or (((rxbuffer(i) And &H40) = 0) And (status And &H1))) <> 0) Then
                            If (rxbuffer(i) And &H40) Then
                                p3string = "----"
                            Else
                                p1string = "----"
                            End If
                        Else
                            '24 bit pressure 1
                            If (rxbuffer(i + 5) And &H80) Then
                                bits = &HFF00
                            Else
                                bits = 0
                            End If
                            bits = bits + rxbuffer(i + 5)
                            bits = bits << 8
                            bits = bits + rxbuffer(i + 6)
                            bits = bits << 8
                            bits = bits + rxbuffer(i + 7)
                            If (rxbuffer(i + 5) And &H80) Then
                                bits = Not bits 'convert to positive number
                                bits += 1
                                p1 = bits
                                p1 = -p1
                            Else
                                p1 = bits
                            End If
                            ' Converts thousandths to bar, then to psi when that unit is selected;
                            ' readings of 1000 or more get two decimals instead of three.
                            p1 /= 1000
                            If (rdoPSI.Checked) Then 'use radiobuttons
                                p1 *= 14.503774
                            End If
                            If (rxbuffer(i) And &H40) Then
                                If (p1 < 1000) Then
                                    p3string = Format(p1, "0.000")
                                Else
                                    p3string = Format(p1, "0.00")
                                End If
                            Else
                                If p1 < 1000 Then
                                    p1string = Format(p1, "0.000")
                                Else
                                    p1string = Format(p1, "0.00")
                                End If
                            End If
                        End If

                        ' The second pressure of the record uses status bit 3 for channel 4, or
                        ' bit 1 for channel 2.
                        If (((((rxbuffer(i) And &H40) <> 0) And (status And &H8)) Or (((rxbuffer(i) And &H40) = 0) And (status And &H2))) <> 0) Then
                            If (rxbuffer(i) And &H40) Then
                                p4string = "----.--"
                            Else
                                p2string = "----.--"
                            End If
                        Else
                            '24 bit pressure 2
                            If (rxbuffer(i + 9) And &H80) Then
                                bits = &HFF00
                            Else
                                bits = 0
                            End If
                            bits = bits + rxbuffer(i + 9)
                            bits = bits << 8
                            bits = bits + rxbuffer(i + 10)
                            bits = bits << 8
                            bits = bits + rxbuffer(i + 11)
                            If (rxbuffer(i + 9) And &H80) Then
                                bits = Not bits 'convert to positive number
                                bits += 1
                                p2 = bits
                                p2 = -p2
                            Else
                                p2 = bits
                            End If
                            p2 /= 1000
                            If (rdoPSI.Checked) Then 'use radiobuttons
                                p2 *= 14.503774
                            End If
                            If (rxbuffer(i) And &H40) Then
                                If (p2 < 1000) Then
                                    p4string = Format(p2, "0.000")
                                Else
                                    p4string = Format(p2, "0.00")
                                End If
                            Else
                                If p2 < 1000 Then
                                    p2string = Format(p2, "0.000")
                                Else
                                    p2string = Format(p2, "0.00")
                                End If
                            End If
                        End If

                        If (((((rxbuffer(i) And &H40) <> 0) And (status And &H4)) Or (((rxbuffer(i) And &H40) = 0) And (status And &H1))) <> 0) Then
                            If (rxbuffer(i) And &H40) Then
                                t3string = "---.-"
                            Else
                                t1string = "---.-"
                            End If
                        Else
                            ' Signed 16-bit value in tenths of a degree Celsius; for example, FF9C
                            ' is -100, giving -10.0 C or 14.0 F.
                            temp16 = rxbuffer(i + 12)
                            temp16 = temp16 << 8
                            temp16 = temp16 + rxbuffer(i + 13)
                            If (rxbuffer(i + 12) And &H80) Then
                                temp16 = Not temp16 'convert to positive number
                                temp16 += 1
                                t1 = temp16
                                t1 = -t1
                            Else
                                t1 = temp16
                            End If
                            t1 /= 10
                            If (rdoFarenheit.Checked) Then               'use radiobuttons
                                t1 *= 1.8
                                t1 += 32
                            End If
                            If (rxbuffer(i) And &H40) Then    'if size = 16
                                t3string = Format(t1, "0.0")
                            Else
                                t1string = Format(t1, "0.0")
                            End If
                        End If

                        ' The second temperature uses the same status bits as the second pressure.
                        If (((((rxbuffer(i) And &H40) <> 0) And (status And &H8)) Or (((rxbuffer(i) And &H40) = 0) And (status And &H2))) <> 0) Then
                            If (rxbuffer(i) And &H40) Then
                                t4string = "---.-"
                            Else
                                t2string = "---.-"
                            End If
                        Else
                            temp16 = rxbuffer(i + 14)
                            temp16 = temp16 << 8
                            temp16 = temp16 + rxbuffer(i + 15)
                            If (rxbuffer(i + 14) And &H80) Then
                                temp16 = Not temp16 'convert to positive number
                                temp16 += 1
                                t2 = temp16
                                t2 = -t2
                            Else
                                t2 = temp16
                            End If
                            t2 /= 10
                            If (rdoFarenheit.Checked) Then          'use radiobuttons
                                t2 *= 1.8
                                t2 += 32
                            End If
                            If (rxbuffer(i) And &H40) Then    'if size = 16
                                t4string = Format(t2, "0.0")
                            Else
                                t2string = Format(t2, "0.0")
                            End If
                        End If
                    End If

                    ' Bit 6 of byte 3 marks the last record of a sample, after which the row is
                    ' written; both flow and pressure records reach this check.
                    If rxbuffer(i + 3) And &H40 Then
                        ' A changed channel set writes a new column header, in the same channel
                        ' order as the row below and labelled with the units currently selected. A
                        ' set of 0 writes nothing but is still remembered.
                        If Not (last_enables = enables) Then
                            If enables Then
                                line = "DATE,TIME"
                                If enables And &H1 Then
                                    line = line & ",P1 " & GetPressureUnitLabel() & ",T1 " & GetTemperatureUnitLabel()
                                End If
                                If enables And &H2 Then
                                    line = line & ",P2 " & GetPressureUnitLabel() & ",T2 " & GetTemperatureUnitLabel()
                                End If
                                If enables And &H4 Then
                                    line = line & ",P3 " & GetPressureUnitLabel() & ",T3 " & GetTemperatureUnitLabel()
                                End If
                                If enables And &H8 Then
                                    line = line & ",P4 " & GetPressureUnitLabel() & ",T4 " & GetTemperatureUnitLabel()
                                End If
                                If enables And &H10 Then
                                    line = line & ",FLOW 1 " & GetFlowUnitLabel() & ",TOTAL 1 " & GetFlowUnitTotalLabel()
                                End If
                                If enables And &H20 Then
                                    line = line & ",FLOW 2 " & GetFlowUnitLabel() & ",TOTAL 2 " & GetFlowUnitTotalLabel()
                                End If
                                ' Lines end with a carriage return only.
                                line = line & vbCr
                                If fileopen Then
                                    filewriter.Write(line)
                                End If
                            End If
                            last_enables = enables
                        End If
                        ' A sample with no channels writes no row, and its status bits carry over
                        ' to the next records.
                        If enables Then
                            ' Date word bits 0-6 hold the day, bits 7-10 the month and bits 11-15
                            ' the two-digit year.
                            day = date_word And &H7F
                            month = (date_word >> 7) And &HF
                            year = (date_word >> 11)
                            Select Case CbbDateFormat.SelectedIndex
                                Case 0
                                    date_string = Format(month, "00") & "/" & Format(day, "00") & "/" & Format(year, "00")
                                Case 1
                                    date_string = Format(day, "00") & "/" & Format(month, "00") & "/" & Format(year, "00")
                                Case 2
                                    date_string = Format(year, "00") & "/" & Format(month, "00") & "/" & Format(day, "00")
                            End Select
                            ' The row is rebuilt from the saved strings in a fixed channel order,
                            ' so its columns line up with the header written for the same mask.
                            line = date_string
                            line = line & "," & Format(num_hours, "00") & ":" & Format(num_minutes, "00") & ":" & Format(num_seconds, "00")

                            If enables And &H1 Then
                                line = line & "," & p1string & "," & t1string
                            End If
                            If enables And &H2 Then
                                line = line & "," & p2string & "," & t2string
                            End If
                            If enables And &H4 Then
                                line = line & "," & p3string & "," & t3string
                            End If
                            If enables And &H8 Then
                                line = line & "," & p4string & "," & t4string
                            End If
                            If enables And &H10 Then
                                line = line & "," & f1string & "," & total1string
                            End If
                            If enables And &H20 Then
                                line = line & "," & f2string & "," & total2string
                            End If

                            line = line & vbCr

                            If fileopen Then
                                filewriter.Write(line)
                            End If
                            ' Clearing both masks starts the next sample empty.
                            enables = 0
                            status = 0
                        End If
                    End If
                End If
                ' Each record is 16 bytes.
                i += 16
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Raw flow values are taken as liters: gallons divides by 3.785411784 liters per gallon, and
    ''' cubic meters divides by 1000. Both rates and totals pass through here.
    ''' </summary>
    Private Function ConvertFlow(ByVal flow As Single) As Single
        If rdoGallons.Checked Then
            flow /= 3.785411784
        End If
        If Me.rdoM3.Checked Then
            flow /= 1000
        End If
        Return flow
    End Function

    ''' <summary>
    ''' Reads a settings record: the low nibble of byte 0, the flag bits of byte 1, a flow unit byte
    ''' 3, a 32-bit big-endian flash address in bytes 5-8 and a battery reading in bytes 9-10. Only
    ''' the flash size and battery are displayed; the other fields are just stored in members.
    ''' </summary>
    Private Sub Decode_header(ByVal i As UInt16)
        Dim z As Single
        eflashbits1 = rxbuffer(i) And &HF
        eflashbits2 = rxbuffer(i + 1)
        ' Each flag is a nonzero test of one bit of byte 1, converted to Boolean.
        memov = eflashbits2 And &H1
        tunits = eflashbits2 And &H2
        punits = eflashbits2 And &H4
        eflashov = eflashbits2 And &H20
        flow_units = rxbuffer(i + 3)
        ' This address is also the denominator for the progress bar in HandleReceivedBytes.
        current_flash_address = rxbuffer(i + 5)
        current_flash_address = current_flash_address << 8
        current_flash_address += rxbuffer(i + 6)
        current_flash_address = current_flash_address << 8
        current_flash_address += rxbuffer(i + 7)
        current_flash_address = current_flash_address << 8
        current_flash_address += rxbuffer(i + 8)

        If Me.LblCurrentFlash.Visible = False Then
            LblCurrentFlash.Visible = True
        End If

        If eflashov Then
            LblCurrentFlash.Text = "33Mb"
        Else
            ' &HF4240 is 1,000,000. Larger addresses are shown in units of 1048576 and smaller
            ' ones in units of 1024; for example, 1048576 shows 1.0Mb and 524288 shows 512.0Kb.
            If current_flash_address > &HF4240 Then
                z = current_flash_address
                LblCurrentFlash.Text = Format(z / 1048576, "0.0") + "Mb"
            Else
                z = current_flash_address
                LblCurrentFlash.Text = Format(z / 1024, "0.0") + "Kb"
            End If
        End If

        ' Battery is a 16-bit value in tenths of a volt, high byte first. For example, 180 shows
        ' 18.0V in black, while 160 shows 16.0V in red because it is below 17.
        z = CUShort(rxbuffer(i + 9)) << 8
        z += rxbuffer(i + 10)
        z /= 10
        LblBattery.Text = Format(z, "#0.0V")
        If z < 17 Then
            LblBattery.ForeColor = Color.Red
        Else
            LblBattery.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' On Start, clears counters, asks for a folder, creates a timestamped CSV and sends the start
    ''' request with a 3-second resend timer. On Stop, it only sets cancel and shortens the timer to
    ''' 500 ms, and TmrMsec then sends CAN and ends the capture over its next two ticks.
    ''' </summary>
    Private Sub BtnStartCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStartCapture.Click
        If BtnStartCapture.Text = "Start Data Capture" Then
            bytes_received = 0
            elapsed_time = 0
            packet_number = 0
            rxcount = 0
            ack_count = 0
            nak_count = 0
            LblPacketNo.Text = ""
            LblElapsedTime.Text = ""
            LblBytes.Text = ""
            LblCurrentFlash.Text = ""
            LblComplete.Text = ""
            LblTimeout.Visible = False
            LblACK.Text = "0"
            LblNakCount.Text = "0"
            LblPkt.Text = "0"
            last_enables = 0
            Try
                results = FolderBrowserDialog1.ShowDialog
            Catch ex As Exception
                MsgBox("Problem selecting folder. " & ex.Message)
            End Try
            Try
                If results = Windows.Forms.DialogResult.OK Then
                    'Create the filename and filestream
                    filename = Format(Now(), "6002 DATA yyMMdd HHmmss") & ".csv"
                    lblFilename.Text = filename
                    full_filename = FolderBrowserDialog1.SelectedPath() & "\" & filename
                    filewriter = New System.IO.StreamWriter(full_filename)
                    LblComplete.Text = ""
                    fileopen = True
                    BtnStartCapture.Text = "Stop Data Capture"
                    rxcount = 0
                    ' Leftover input is dropped and started is set before the request goes out, so
                    ' the first block is buffered from its first byte.
                    SerialPort1.DiscardInBuffer()
                    started = True
                    sent_C = True
                    TmrMsec.Stop()
                    ' The request is resent up to 16 times at 3-second intervals, about 51 seconds
                    ' in all, before TmrMsec reports a timeout.
                    retries = 16
                    TmrMsec.Interval = 3000
                    TmrMsec.Start()

                    ' The checkbox chooses 1024-byte blocks with a lowercase request, or 128-byte
                    ' blocks with an uppercase C. xmodem_size must match what the device sends,
                    ' because blocks are recognized only by their exact length.
                    If chkXmodemType.Checked Then
                        SerialPort1.Write("c")
                        xmodem_size = 1029
                    Else
                        SerialPort1.Write("C")
                        xmodem_size = 133
                    End If
                ElseIf results = Windows.Forms.DialogResult.Cancel Then
                    fileopen = False
                End If
            Catch ex As Exception
                MsgBox("Problem opening file" & ex.Message)
                fileopen = False
            End Try
        Else
            cancel = True
            TmrMsec.Stop()
            TmrMsec.Interval = 500
            TmrMsec.Start()
        End If
    End Sub

    ''' <summary>
    ''' Ends a capture on any path: stops the elapsed clock, closes the file and clears counters and
    ''' labels. It leaves TmrMsec to the caller and does not touch the port.
    ''' </summary>
    Public Sub StopCapture()
        TmrSeconds.Stop()
        BtnStartCapture.Text = "Start Data Capture"
        If fileopen Then
            filewriter.Close()
            fileopen = False
        End If
        bytes_received = 0
        elapsed_time = 0
        packet_number = 0
        LblPacketNo.Text = ""
        LblElapsedTime.Text = ""
        LblBytes.Text = ""
        LblCurrentFlash.Text = ""
        LblComplete.Text = ""
        PgbBytesReceived.Value = 0
        rxcount = 0
    End Sub

    ''' <summary>
    ''' Works in three modes, checked in order: cancelling, waiting for the first block, and waiting
    ''' after a reply.
    ''' </summary>
    Private Sub TmrMsec_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrMsec.Tick
        If cancel Then
            If Not sent_CAN Then
                sent_CAN = True
                SerialPort1.Write(Chr(24))
            Else
                sent_CAN = False
                TmrMsec.Stop()
                cancel = False
                StopCapture()

            End If
        Else
            ' Until the first block arrives, the start request is repeated every 3 seconds and the
            ' block size is set again from the checkbox.
            If sent_C Then
                ' With 16 retries the request goes out 17 times in all (once at start plus 16
                ' resends), and the 17th tick reports the timeout.
                If retries = 0 Then
                    sent_C = False
                    StopCapture()
                    LblTimeout.Visible = True
                    TmrMsec.Stop()
                Else
                    If chkXmodemType.Checked Then
                        SerialPort1.Write("c")
                        xmodem_size = 1029
                    Else
                        SerialPort1.Write("C")
                        xmodem_size = 133
                    End If
                    TmrMsec.Stop()
                    TmrMsec.Interval = 3000
                    TmrMsec.Start()
                    retries -= 1
                End If
            ElseIf (sent_ack = True) Or (sent_nak = True) Then
                'debug
                rxcount = 0
                ' After 16 repeats with no complete block or EOT, for example 17 ticks of 2
                ' seconds (about 34 seconds) after an ACK, the capture ends with a timeout.
                If retries = 0 Then
                    sent_nak = False
                    sent_ack = False
                    TmrMsec.Stop()
                    LblTimeout.Visible = True
                    StopCapture()
                Else
                    ' Repeats the last reply sent, as recorded in sent_ack and sent_nak.
                    If sent_ack Then
                        SerialPort1.Write(Chr(6))
                    End If
                    If (sent_nak) Then
                        SerialPort1.Write(Chr(21))
                    End If
                    retries -= 1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used only for the column header; Process_packet converts readings to psi when this radio
    ''' button is set.
    ''' </summary>
    Private Function GetPressureUnitLabel() As String
        If rdoPSI.Checked Then
            GetPressureUnitLabel = "psi"
        Else
            GetPressureUnitLabel = "bar"
        End If
    End Function

    Private Function GetTemperatureUnitLabel() As String
        If rdoFarenheit.Checked Then
            GetTemperatureUnitLabel = "F"
        Else
            GetTemperatureUnitLabel = "C"
        End If
    End Function

    ''' <summary>
    ''' Returns an empty label if none of the three flow unit buttons is checked.
    ''' </summary>
    Private Function GetFlowUnitLabel() As String
        If rdoLiters.Checked Then
            GetFlowUnitLabel = "L/min"
        ElseIf rdoGallons.Checked Then
            GetFlowUnitLabel = "gal/min"
        ElseIf rdoM3.Checked Then
            GetFlowUnitLabel = "m³/min"
        Else : Return ""
        End If

    End Function

    ''' <summary>
    ''' Makes the same choice as GetFlowUnitLabel, but for totals, so the label has no per-minute
    ''' part.
    ''' </summary>
    Private Function GetFlowUnitTotalLabel() As String
        If rdoLiters.Checked Then
            GetFlowUnitTotalLabel = "L"
        ElseIf rdoGallons.Checked Then
            GetFlowUnitTotalLabel = "gal"
        ElseIf rdoM3.Checked Then
            GetFlowUnitTotalLabel = "m³"
        Else : Return ""
        End If

    End Function

End Class
