Imports Xunit

''' <summary>The serial jobs, through Form1 on the socat line with the logger stand-in.</summary>
Public Class SerialTests
    Shared ReadOnly Sample As String() = IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/Logger/sample.txt"))
    Shared ReadOnly SampleRows As String() = {
        "DATE,TIME,P1 psi,T1 F,P2 psi,T2 F,P3 psi,T3 F,P4 psi,T4 F,FLOW 1 gal/min,TOTAL 1 gal,FLOW 2 gal/min,TOTAL 2 gal",
        "03/15/21,10:30:00,21.756,70.7,32.633,23.0,-7.252,86.0,145.038,32.0,1.000,3.236,2.000,26.417",
        "03/15/21,10:31:00,21.901,71.6,32.779,24.8,-7.107,86.9,145.183,32.9,1.003,3.566,2.003,26.708"}

    <Fact>
    Public Sub PortListShowsTheLinkedPort()
        Using b As New Bench()
            b.ListPorts()
            Assert.Contains(Bench.Port, b.Form.CbbCOMPorts.Items.Cast(Of String)())
            Assert.True(b.Form.BtnConnect.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectOpensAndDisconnectClosesThePort()
        Using b As New Bench()
            b.Connect()
            Assert.True(b.Form.SerialPort1.IsOpen)
            Assert.Equal("Disconnect", b.Form.BtnConnect.Text)
            Assert.True(b.Form.BtnStartCapture.Enabled)
            b.Form.BtnConnect.PerformClick()
            Assert.True(Bench.Pump(Function() Not b.Form.SerialPort1.IsOpen))
            Assert.Equal("Connect", b.Form.BtnConnect.Text)
            Assert.False(b.Form.BtnStartCapture.Enabled)
            Assert.Empty(b.Messages)
        End Using
    End Sub

    <Theory>
    <InlineData(True, 1)>
    <InlineData(False, 2)>
    Public Sub CaptureEndsCompleteWithTheSampleRows(oneK As Boolean, blocks As Integer)
        Using b As New Bench(Sample)
            ' Checked asks for 1024-byte blocks and unchecked for 128; the expected counts mean
            ' the sample fills one 1K block or two 128-byte blocks, so LblBytes reads 1024 or 256,
            ' padding included.
            b.Form.chkXmodemType.Checked = oneK
            Assert.Equal(SampleRows, b.Capture())
            Assert.True(b.FileClosed)
            Assert.Equal(CStr(blocks), b.Form.LblPacketNo.Text)
            Assert.Equal(CStr(blocks * If(oneK, 1024, 128)), b.Form.LblBytes.Text)
            Assert.Equal("Start Data Capture", b.Form.BtnStartCapture.Text)
            Assert.Contains("sent ETB" & Environment.NewLine & "got ACK", b.LoggerLog)
        End Using
    End Sub

    <Fact>
    Public Sub SpoiledBlockGetsNakAndItsResentCopyIsTaken()
        Using b As New Bench(Sample, "--spoil 2")
            b.Form.chkXmodemType.Checked = False
            Assert.Equal(SampleRows, b.Capture())
            Assert.Equal("1", b.Form.LblNakCount.Text)
            Assert.Equal("2", b.Form.LblPacketNo.Text)
            Assert.Contains("sent block 2 (128 bytes, CRC 68CF)" & Environment.NewLine & "got NAK" & Environment.NewLine & "sent block 2 (128 bytes, CRC 68CE)", b.LoggerLog)
        End Using
    End Sub

    <Fact>
    Public Sub StopSendsCanAndClosesTheFile()
        ' Without records there is no logger process, so the test reads the logger end itself to
        ' see the two bytes the form sends.
        Using b As New Bench(), logger As New IO.FileStream(b.LoggerEnd, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sent = Threading.Tasks.Task.Run(Function() {logger.ReadByte(), logger.ReadByte()})
            b.Connect()
            b.Form.BtnStartCapture.PerformClick()
            b.Form.BtnStartCapture.PerformClick()
            Assert.True(Bench.Pump(Function() sent.IsCompleted AndAlso b.Form.BtnStartCapture.Text = "Start Data Capture"))
            Assert.Equal({AscW("c"c), 24}, sent.Result)
            Assert.True(b.FileClosed)
            Assert.True(b.Form.SerialPort1.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub NoAnswerToTheRequestEndsInTimeout()
        Using b As New Bench()
            b.Connect()
            b.Form.BtnStartCapture.PerformClick()
            ' The private retries field is zeroed through reflection while nobody answers, and the
            ' timeout label must then show within Pump's ten seconds.
            b.Field("retries") = CByte(0)
            Assert.True(Bench.Pump(Function() b.Form.LblTimeout.Visible))
            Assert.Equal("Start Data Capture", b.Form.BtnStartCapture.Text)
            Assert.True(b.FileClosed)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesTheFileAndThePort()
        Using b As New Bench()
            b.Connect()
            b.Form.BtnStartCapture.PerformClick()
            b.Form.Close()
            ' Closing in mid-capture must release both the port and the file; Dispose then skips
            ' Form.Close because the form is already disposed.
            Assert.True(Bench.Pump(Function() Not b.Form.SerialPort1.IsOpen))
            Assert.True(b.FileClosed)
        End Using
    End Sub
End Class
