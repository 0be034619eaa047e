Imports Xunit

''' <summary>The rules of decoding records into rows and labels, through 1K captures with the logger stand-in.</summary>
Public Class RecordTests
    ' P1/T1 P2/T2 record, last of its sample: 10:30:00 on 2021-03-15, P1 1.500 bar, P2 2.250 bar, T1 21.5 C, T2 -5.0 C.
    Const Channels12 = "03 A9 8F 4A 1E 00 05 DC 00 00 08 CA 00 D7 FF CE"

    Private Shared Function Capture(records As String(), Optional setup As Action(Of Form1) = Nothing) As String()
        Using b As New Bench(records)
            setup?.Invoke(b.Form)
            Return b.Capture()
        End Using
    End Function

    <Theory>
    <InlineData(True, "DATE,TIME,P1 bar,T1 C,FLOW 1 L/min,TOTAL 1 L", "03/15/21,10:30:00,-1.000,-10.0,3.785,12.250")>
    <InlineData(False, "DATE,TIME,P1 psi,T1 F,FLOW 1 m³/min,TOTAL 1 m³", "03/15/21,10:30:00,-14.504,14.0,0.004,0.012")>
    Public Sub UnitsApplyToNegativeValuesAndToHeaderLabels(metric As Boolean, header As String, row As String)
        Dim records = {"01 A9 8F 0A 1E FF FC 18 00 00 00 00 FF 9C 00 00",
                       "01 A9 8F CA 1E 00 00 FA 00 00 00 0C 00 00 0E C9"}
        ' The same two records are decoded both ways, but the non-metric run picks cubic metres
        ' for flow, so the flow columns compare litres with m³: 3.785 L/min is 0.004 m³/min and
        ' 12.250 L is 0.012 m³, while -1.000 bar is -14.504 psi and -10.0 C is 14.0 F.
        Assert.Equal({header, row}, Capture(records, Sub(f)
                                                         f.rdoBar.Checked = metric
                                                         f.rdoCelcius.Checked = metric
                                                         f.rdoLiters.Checked = metric
                                                         f.rdoM3.Checked = Not metric
                                                     End Sub))
    End Sub

    <Fact>
    Public Sub FlaggedPressureAndTemperatureAreWrittenAsDashes()
        ' Channel 1 flagged (byte 0 bit 4) and channel 4 flagged (byte 0 bit 5).
        Dim rows = Capture({"13 A9 8F 0A 1E 00 05 DC 00 00 08 CA 00 D7 FF CE",
                            "6C A9 8F 4A 1E FF FE 0C 00 00 27 10 01 2C 00 00"})
        ' Columns run P1 to T4 and the dash pattern follows each column's number format, so P1
        ' shows as ---- but P4 as ----.--, and temperatures as ---.-.
        Assert.Equal("03/15/21,10:30:00,----,---.-,32.633,23.0,-7.252,86.0,----.--,---.-", rows(1))
    End Sub

    <Fact>
    Public Sub NewHeaderRowWhenTheSetOfChannelsChanges()
        Dim rows = Capture({Channels12, Channels12,
                            "01 A9 8F 0A 1F 00 05 DC 00 00 00 00 00 D7 00 00",
                            "01 A9 8F CA 1F 00 00 FA 00 00 00 0C 00 00 0E C9"})
        ' The two identical records give two identical rows under one header, and the record with
        ' a different set of channels gets its own header row before its data.
        Assert.Equal({"DATE,TIME,P1 psi,T1 F,P2 psi,T2 F",
                      "03/15/21,10:30:00,21.756,70.7,32.633,23.0",
                      "03/15/21,10:30:00,21.756,70.7,32.633,23.0",
                      "DATE,TIME,P1 psi,T1 F,FLOW 1 gal/min,TOTAL 1 gal",
                      "03/15/21,10:31:00,21.756,70.7,1.000,3.236"}, rows)
    End Sub

    <Theory>
    <InlineData("00 00 00 00 80 00 07 D0 00 00 B4", "500.0Kb", "18.0V", False)>
    <InlineData("00 00 00 00 80 00 20 00 00 00 A9", "2.0Mb", "16.9V", True)>
    <InlineData("00 20 00 00 80 00 00 01 00 00 AA", "33Mb", "17.0V", False)>
    Public Sub DataHeaderShowsMemoryAndBattery(header As String, memory As String, battery As String, red As Boolean)
        Using b As New Bench({header & " 00 00 00 00 00"})
            Assert.Empty(b.Capture())
            Assert.Equal(memory, b.Form.LblCurrentFlash.Text)
            Assert.Equal(battery, b.Form.LblBattery.Text)
            Assert.Equal(If(red, Drawing.Color.Red, Drawing.Color.Black), b.Form.LblBattery.ForeColor)
        End Using
    End Sub

    <Theory>
    <InlineData(0, "03/15/21")>
    <InlineData(1, "15/03/21")>
    <InlineData(2, "21/03/15")>
    Public Sub DateIsWrittenInTheChosenFormat(format As Integer, expected As String)
        ' Indexes 0, 1 and 2 are MM/DD/YY, DD/MM/YY and YY/MM/DD, so the same day's digits come
        ' out reordered.
        Dim rows = Capture({Channels12}, Sub(f) f.CbbDateFormat.SelectedIndex = format)
        Assert.Equal(expected & ",10:30:00,21.756,70.7,32.633,23.0", rows(1))
    End Sub

    <Fact>
    Public Sub FlaggedFlow2IsWrittenAsDashes()
        ' Flow 2 records, each the last of its sample; the first has byte 0 bit 3 set.
        Dim rows = Capture({"4A A9 8F CA 1E 00 00 00 00 00 00 64 00 00 1D 93",
                            "42 A9 8F CA 1F 00 00 00 00 00 00 64 00 00 1D 93"})
        ' For the flagged record, both the flow and the total become ----, while the next record,
        ' with the bit clear, is written as numbers.
        Assert.Equal({"DATE,TIME,FLOW 2 gal/min,TOTAL 2 gal",
                      "03/15/21,10:30:00,----,----",
                      "03/15/21,10:31:00,2.000,26.417"}, rows)
    End Sub
End Class
