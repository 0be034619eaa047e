Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub LoadedFormOffersChoicesWithDefaults()
        ' A bare Form1 with no Bench and no serial line; Show raises Load, so the lists and
        ' defaults are checked before any port is listed, while both buttons still start disabled.
        Using f As New Form1()
            f.Show()
            Assert.Equal({"MM/DD/YY", "DD/MM/YY", "YY/MM/DD"}, f.CbbDateFormat.Items.Cast(Of String)())
            Assert.Equal(0, f.CbbDateFormat.SelectedIndex)
            Assert.Equal({115200, 57600, 38400, 19200, 9600}, f.CbbBaudRate.Items.Cast(Of Integer)())
            Assert.Equal("115200", f.CbbBaudRate.Text)
            Assert.True(f.rdoPSI.Checked AndAlso f.rdoFarenheit.Checked AndAlso f.rdoGallons.Checked)
            Assert.False(f.BtnConnect.Enabled)
            Assert.False(f.BtnStartCapture.Enabled)
        End Using
    End Sub
End Class
