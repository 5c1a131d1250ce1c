Imports pelnodexModCommon.modCommon
Imports Xunit

''' <summary>Each job of velvoTor, run as its users run it.</summary>
Public Class JobTests
    ''' <summary>
    ''' Joins each row's dd_gubun and dd_code in row order, so a B row P1 followed by a C row H1
    ''' reads "BP1,CH1".
    ''' </summary>
    Private Shared Function Codes(rows As DataRow()) As String
        Return String.Join(",", rows.Select(Function(r) r("dd_gubun") & r("dd_code")))
    End Function

    <Fact>
    Public Sub WindowListsTheBusinessesAndThisMonth()
        ' Business 2's doctor goes in first and business 1 has two doctors, yet the combo is
        ' expected to list each business once, 1 before 2.
        SetDoctors("2:01", "1:01", "1:02")
        Dim frm = OpenWindow()
        Assert.Equal({"1 사업자", "2 사업자"}, frm.cmbSaup.Items.Cast(Of Object).Select(Function(i) frm.cmbSaup.GetItemText(i)))
        Assert.True(frm.cmbSaup.Enabled)
        Assert.Equal(Format(Now, "yyyy-MM"), frm.dtpSym.Text)
        Assert.Equal(Format(Now, "yyyy-MM"), frm.dtpEym.Text)
        Assert.True(frm.chkAll.Checked)
        Assert.False(frm.txtSChart.Enabled OrElse frm.txtEChart.Enabled)
        frm.Close()

        ' With one business the combo is disabled, and with no doctor rows it is empty and
        ' disabled.
        SetDoctors("1:01")
        frm = OpenWindow()
        Assert.Equal(1, frm.cmbSaup.Items.Count)
        Assert.False(frm.cmbSaup.Enabled)
        frm.Close()

        SetDoctors()
        frm = OpenWindow()
        Assert.Equal(0, frm.cmbSaup.Items.Count)
        Assert.False(frm.cmbSaup.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ConvertFromTheWindowRebuildsTheChosenVisits()
        Dim clinic As New Business("21", False, "jr202401", "jy202401")
        SetDoctors("21:01")
        clinic.AddVisit(1, "2", "00000001", "20240105", pulv:="1")
        clinic.AddPrescription(1, "2", "00000001", "20240105", 1, "P1")
        ' Visit 2 is weibgu 1. The default option leaves it out, and it only gets a history row
        ' after optIb is checked below.
        clinic.AddVisit(2, "1", "00000002", "20240106")
        ' A visit with jr_dc "1" gets no history under these settings.
        clinic.AddVisit(3, "2", "00000003", "20240107", dc:="1")
        clinic.AddVisit(4, "1", "00000005", "20240108")
        Dim frm = OpenWindow()
        ' The range is December 2023 to January 2024, but only jr202401 exists. So only January's
        ' jc, js, jn and kb tables are expected to be made, and jc202312 stays absent.
        frm.dtpSym.Value = #12/1/2023#
        frm.dtpEym.Value = #1/1/2024#

        ' A second click while the conversion runs starts no other.
        frm.BeginInvoke(New Action(AddressOf frm.btnConv.PerformClick))
        Assert.Equal({"변환이 완료되었습니다."}, Messages(AddressOf frm.btnConv.PerformClick))
        Assert.True(frm.btnConv.Enabled)
        Assert.Equal("BP1", Codes(clinic.History("00000001")))
        Assert.Empty(clinic.History("00000002"))
        Assert.Empty(clinic.History("00000003"))
        Assert.All({"jc", "js", "jn", "kb"}, Sub(t) Assert.True(TableExists(clinic.Db, t & "202401")))
        Assert.False(TableExists(clinic.Db, "jc202312"))
        Assert.Equal("100%", frm.Bar.Text)
        Assert.Equal("2024년 01월 과거내역생성", frm.lblStatus.Text)

        ' Checking optIb unchecks optWe. The chart range 00000002 to 00000004 then takes chart 2
        ' but leaves chart 5 out.
        frm.optIb.Checked = True
        Assert.False(frm.optWe.Checked)
        frm.chkAll.Checked = False
        frm.txtSChart.Text = "00000002"
        frm.txtEChart.Text = "00000004"
        Messages(AddressOf frm.btnConv.PerformClick)
        Assert.Equal(1, clinic.History("00000002").Length)
        Assert.Empty(clinic.History("00000005"))

        ' Swapping jy202401 for a one-column table makes the run fail, so its single message is
        ' something other than the completion text.
        Exec($"DROP TABLE {clinic.Db}.jy202401", $"CREATE TABLE {clinic.Db}.jy202401 (jy_auto INT)")
        Assert.NotEqual("변환이 완료되었습니다.", Assert.Single(Messages(AddressOf frm.btnConv.PerformClick)))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ConvertAHanbangBusinessFromTheWindow()
        ' For a hanbang business, history goes to hhistory tables, and the js row's name is
        ' expected from hsk, not sk.
        Dim clinic As New Business("31", True, "jr202402", "jy202402", "js202402")
        SetDoctors("31:80")
        Exec("DELETE FROM hsk WHERE sk_code = 'H1'", "INSERT INTO hsk VALUES ('H1', '침치료', '20240101')")
        clinic.AddVisit(1, "2", "00000001", "20240210")
        clinic.AddPrescription(1, "2", "00000001", "20240210", 1, "P1")
        ' jy_chim and jy_hyul1 on the prescription are expected to come through as dd_chim and
        ' dd_hyul1 of its B row.
        Exec($"UPDATE {clinic.Db}.jy202402 SET jy_chim = '1', jy_hyul1 = 'LI4'",
             $"INSERT INTO {clinic.Db}.js202402 (js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_skcode, js_etc4)
               VALUES ('31', '2', '00000001', '11', '1', '20240210', 'H1', '')")
        Dim frm = OpenWindow()
        frm.dtpSym.Value = #2/1/2024#
        frm.dtpEym.Value = #2/1/2024#

        Assert.Equal({"변환이 완료되었습니다."}, Messages(AddressOf frm.btnConv.PerformClick))
        Dim rows = clinic.History("00000001")
        Assert.Equal("BP1,CH1", Codes(rows))
        Assert.Equal("1LI4", rows(0)("dd_chim") & rows(0)("dd_hyul1"))
        Assert.Equal("침치료", rows(1)("dd_myung"))
        Assert.Equal("2024년 02월 한방 과거내역생성", frm.lblStatus.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ChecksStopAConversionAndChartBoxesArePadded()
        Dim clinic As New Business("41", False, "jr202401")
        SetDoctors("41:01")
        clinic.AddVisit(1, "2", "00000001", "20240105")
        Dim frm = OpenWindow()
        ' Unchecking chkAll enables the chart boxes empty. Leaving the start box pads "12" to
        ' eight digits.
        frm.chkAll.Checked = False
        Assert.True(frm.txtSChart.Enabled AndAlso frm.txtSChart.Text = "")
        frm.txtSChart.Focus()
        frm.txtSChart.Text = "12"
        frm.txtEChart.Focus()
        Assert.Equal("00000012", frm.txtSChart.Text)

        ' Each case gives a start chart, an end chart and a start month, with the end month fixed
        ' at 2024-01. Each case must stop with just its own message. The empty history of chart 1
        ' afterwards shows that none of them converted anything.
        For Each check In {({"", "00000009", "2024-01"}, "시작차트를 확인하세요.!!"),
                           ({"00000001", "", "2024-01"}, "종료차트를 확인하세요.!!"),
                           ({"00000009", "00000001", "2024-01"}, "차트번호를 확인하세요.!!"),
                           ({"00000001", "00000009", "2024-02"}, "시작년월이 종료년월보다 더 큽니다..!!")}
            frm.txtSChart.Text = check.Item1(0)
            frm.txtEChart.Text = check.Item1(1)
            frm.dtpSym.Text = check.Item1(2)
            frm.dtpEym.Text = "2024-01"
            Assert.Equal({check.Item2}, Messages(AddressOf frm.btnConv.PerformClick))
        Next
        Assert.Empty(clinic.History("00000001"))

        ' Checking chkAll again fills the full range 00000000 to 99999999 and disables the boxes.
        frm.chkAll.Checked = True
        Assert.Equal("00000000-99999999", frm.txtSChart.Text & "-" & frm.txtEChart.Text)
        Assert.False(frm.txtSChart.Enabled)
        frm.Close()
    End Sub

    <Fact>
    Public Sub EndClosesTheWindow()
        Dim frm = OpenWindow()
        frm.btnEnd.PerformClick()
        Assert.True(frm.IsDisposed)
        Assert.Null(myCon)
    End Sub

    <Fact>
    Public Sub BatchModeConvertsEveryBusiness()
        ' Business 60's broken jy202401 makes its conversion fail. Even so, 61 and 62 are expected
        ' to be converted, and the program to exit with code 1.
        Dim failing As New Business("60", False, "jr202401", "jy202401")
        Exec($"DROP TABLE {failing.Db}.jy202401", $"CREATE TABLE {failing.Db}.jy202401 (jy_auto INT)")
        failing.AddVisit(1, "2", "00000004", "20240110")
        Dim clinic As New Business("61", False, "jr202401", "jr202403")
        Dim hanbang As New Business("62", True, "jr202402")
        SetDoctors("60:01", "61:01", "62:80")
        clinic.AddVisit(1, "1", "00000001", "20240110")
        clinic.AddVisit(1, "2", "00000002", "20240311")
        hanbang.AddVisit(1, "2", "00000003", "20240212")

        ' The arguments are the start and end month. Business 61's January and March visits both
        ' convert, although there is no jr202402.
        Dim program = RunProgram("202401 202403")
        Assert.True(program.WaitForExit(60000))
        Assert.Equal(1, program.ExitCode)
        Assert.Single(clinic.History("00000001"))
        Assert.Single(clinic.History("00000002"))
        Assert.Single(hanbang.History("00000003"))
    End Sub

    <Fact>
    Public Sub HistoryAddRebuildsTheVisitsOfADateRange()
        Dim clinic As New Business("71", False, "jr202312", "jy202312", "jr202401", "jy202401")
        clinic.AddVisit(1, "2", "00000001", "20231231")
        clinic.AddVisit(2, "2", "00000001", "20240102")
        clinic.AddVisit(3, "2", "00000001", "20240120")
        Dim history As New clsHistoryConv

        ' The dates are yyyyMMdd and inclusive. 20231231 and 20240102 lie within 20231215 to
        ' 20240110, but 20240120 does not.
        Assert.True(history.HistoryAdd("71", "2", "20231215", "20240110"))
        Assert.Equal({"20231231", "20240102"}, clinic.History("00000001").Select(Function(r) r("dd_ymd")))
        ' A dashed date gives False, and so does a month with no tables.
        Assert.False(history.HistoryAdd("71", "2", "2024-01-01", "20240110"))
        Assert.False(history.HistoryAdd("71", "2", "20240201", "20240229"))
    End Sub

    <Fact>
    Public Sub AnUnreachableDatabaseIsToldAndEndsTheProgram()
        ' Port 1 makes the connection fail. xdotool presses Return on the velvoTor message box,
        ' and the program must then end by itself.
        Dim program = RunProgram("", port:="1")
        Try
            Dim closeBox = Process.Start("xdotool", "search --sync --name velvoTor key Return")
            Assert.True(closeBox.WaitForExit(30000))
            Assert.True(program.WaitForExit(30000))
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub
End Class
