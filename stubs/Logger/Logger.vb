' Stand-in for the data logger on the other end of the serial line: the device's side of the
' XMODEM-CRC transfer, sending records read from a text file. It is not the device's firmware.
'
' Usage: Logger DEVICE RECORDS [--spoil N]
'   DEVICE   the logger's end of the line (a pty made by socat)
'   RECORDS  one 16-byte record a line in hex (spaces allowed, '#' starts a comment)
'   --spoil N  spoils the CRC of block N the first time it is sent, so that it gets a NAK
'
' It waits for 'C' (128-byte blocks, SOH) or 'c' (1024-byte blocks, STX), sends the blocks numbered
' 1, 2, ... (on ACK the next, on NAK the same again, on CAN it stops), then EOT and ETB, each alone
' and each waiting for its ACK, and then waits for the next request.
Module Logger
    Const SOH As Byte = 1, STX As Byte = 2, EOT As Byte = 4, ACK As Byte = 6, NAK As Byte = 21, ETB As Byte = 23, CAN As Byte = 24

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: Logger DEVICE RECORDS [--spoil N]")
            Return 2
        End If
        Dim spoil = If(args.Length >= 4 AndAlso args(2) = "--spoil", CInt(args(3)), 0)
        Dim data = ReadRecords(args(1))
        Using input As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1),
              output As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
            Console.WriteLine("waiting for C or c on " & args(0))
            Do
                Dim request = input.ReadByte()
                If request < 0 Then Return 0
                If request = AscW("C"c) OrElse request = AscW("c"c) Then
                    Send(input, output, data, If(request = AscW("c"c), 1024, 128), spoil)
                    spoil = 0
                End If
            Loop
        End Using
    End Function

    Function ReadRecords(path As String) As Byte()
        Dim data As New List(Of Byte)
        For Each line In IO.File.ReadAllLines(path)
            Dim hex = line.Split("#"c)(0).Replace(" ", "").Replace(vbTab, "")
            If hex = "" Then Continue For
            If hex.Length <> 32 Then Throw New FormatException("not a 16-byte record: " & line)
            For k = 0 To 30 Step 2
                data.Add(Convert.ToByte(hex.Substring(k, 2), 16))
            Next
        Next
        Return data.ToArray()
    End Function

    ''' <summary>CRC-16 with polynomial 0x1021 and a start value of 0, over the block's data.</summary>
    Function Crc16(block As Byte(), start As Integer, count As Integer) As Integer
        Dim crc = 0
        For k = start To start + count - 1
            crc = crc Xor (CInt(block(k)) << 8)
            For bit = 1 To 8
                crc = If((crc And &H8000) <> 0, (crc << 1) Xor &H1021, crc << 1) And &HFFFF
            Next
        Next
        Return crc
    End Function

    Sub Send(input As IO.Stream, output As IO.Stream, data As Byte(), size As Integer, spoil As Integer)
        Dim blocks = Math.Max(1, (data.Length + size - 1) \ size)
        Dim number = 1
        Do While number <= blocks
            Dim packet(size + 4) As Byte
            packet(0) = If(size = 1024, STX, SOH)
            packet(1) = CByte(number And &HFF)
            packet(2) = CByte(255 - packet(1))
            For k = 0 To size - 1
                Dim at = (number - 1) * size + k
                packet(3 + k) = If(at < data.Length, data(at), CByte(&HFF))
            Next
            Dim crc = Crc16(packet, 3, size)
            If number = spoil Then
                crc = crc Xor 1
                spoil = 0
            End If
            packet(size + 3) = CByte(crc >> 8)
            packet(size + 4) = CByte(crc And &HFF)
            output.Write(packet, 0, packet.Length)
            output.Flush()
            Console.WriteLine("sent block {0} ({1} bytes, CRC {2:X4})", number, size, crc)
            Select Case Reply(input)
                Case ACK : number += 1
                Case NAK
                Case Else : Return
            End Select
        Loop
        For Each control In {EOT, ETB}
            output.WriteByte(control)
            output.Flush()
            Console.WriteLine(If(control = EOT, "sent EOT", "sent ETB"))
            If Reply(input) <> ACK Then Return
        Next
    End Sub

    ''' <summary>Waits for ACK, NAK or CAN, passing over anything else. -1 when the line closes.</summary>
    Function Reply(input As IO.Stream) As Integer
        Do
            Dim b = input.ReadByte()
            Select Case b
                Case ACK : Console.WriteLine("got ACK")
                Case NAK : Console.WriteLine("got NAK")
                Case CAN : Console.WriteLine("got CAN")
                Case -1 : Console.WriteLine("line closed")
                Case Else : Continue Do
            End Select
            Return b
        Loop
    End Function
End Module
