' Stand-in for Windows' serial event thread, compiled into the program only when it is not built on
' Windows. Mono on Linux never raises SerialPort.DataReceived, so Form1.DataReceived would never
' run. From Load on, this background thread raises SerialPort1's DataReceived, through Mono's
' internal SerialPort.OnDataReceived, whenever the port is open and holds bytes, as the event
' thread on Windows does.
Partial Class Form1
    Private Sub StartSerialEventPump(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Const Hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim raise = GetType(IO.Ports.SerialPort).GetMethod("OnDataReceived", Hidden, Nothing, {GetType(IO.Ports.SerialDataReceivedEventArgs)}, Nothing)
        Dim args = Activator.CreateInstance(GetType(IO.Ports.SerialDataReceivedEventArgs), Hidden, Nothing, New Object() {IO.Ports.SerialData.Chars}, Nothing)
        Dim pump As New Threading.Thread(
            Sub()
                Do Until IsDisposed
                    Try
                        If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then
                            raise.Invoke(SerialPort1, New Object() {args})
                            Continue Do
                        End If
                    Catch ex As Exception
                        ' The port was closed between the check and the call; wait for it to open.
                    End Try
                    Threading.Thread.Sleep(5)
                Loop
            End Sub)
        pump.IsBackground = True
        pump.Start()
    End Sub
End Class
