Imports pelnodexModCommon.modCommon
Imports Xunit

''' <summary>The rules that the jobs rest on.</summary>
Public Class RuleTests
    <Fact>
    Public Sub MakeHistoryCopiesEachSourceByItsRulesAndDropsStaleRows()
        ' Visit 1 has jr_pulv and two prescriptions, the second with jy_notpulv. Visit 2's
        ' prescription gets a NULL jy_ilto. Visit 3 has no source rows.
        Dim clinic As New Business("81", False, "jr202401", "jy202401", "jc202401", "js202401")
        clinic.AddVisit(1, "2", "00000001", "20240110", pulv:="1")
        clinic.AddPrescription(1, "2", "00000001", "20240110", 1, "P1")
        clinic.AddPrescription(1, "2", "00000001", "20240110", 2, "P2", notpulv:="1")
        clinic.AddVisit(2, "2", "00000002", "20240111")
        clinic.AddPrescription(2, "2", "00000002", "20240111", 1, "P3")
        Exec($"ALTER TABLE {clinic.Db}.jy202401 MODIFY jy_ilto DOUBLE NULL", $"UPDATE {clinic.Db}.jy202401 SET jy_ilto = NULL WHERE jy_yscode = 'P3'")
        clinic.AddVisit(3, "2", "00000003", "20240112")
        Dim visit = "'81', '2', '00000001', '11', '1', '20240110'"
        ' The jc rows have chgubun 3, 2 and 1. The expected O1 as A and O3 as D, with O2 absent,
        ' mean chgubun 1 gives A, 3 gives D, and 2 is dropped.
        Exec($"INSERT INTO {clinic.Db}.jc202401 (jc_saup, jc_weibgu, jc_chart, jc_yuhyung, jc_jinchal, jc_ymd, jc_chgubun, jc_spcode)
               VALUES ({visit}, '3', 'O3'), ({visit}, '2', 'O2'), ({visit}, '1', 'O1')",
             $"INSERT INTO {clinic.Db}.js202401 (js_saup, js_weibgu, js_chart, js_yuhyung, js_jinchal, js_ymd, js_dup, js_skcode, js_etc4)
               VALUES ({visit}, 1, 'S1', ''), ({visit}, 2, 'S2', '저장된 이름')",
             "DELETE FROM sk WHERE sk_code = 'S1'",
             "INSERT INTO sk VALUES ('S1', '옛 이름', '20230101'), ('S1', '지금 이름', '20240101'), ('S1', '나중 이름', '20240201')",
             "CREATE TABLE history0000 LIKE history",
             $"INSERT INTO history0000 (dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, dd_ymd, dd_dup, dd_code) VALUES ({visit}, 9, 'STALE')")

        Assert.True(New clsHistoryConv().HistoryAdd("81", "2", "20240101", "20240131"))

        Dim rows = clinic.History("00000001")
        ' dd_dup runs 1 to 6 over the B, A, D and C rows in that order. P3's dd_etc2 is empty,
        ' matching its NULL jy_ilto.
        Assert.Equal("1B P1 1,2B P2 2,3A O1 ,4D O3 ,5C S1 지금 이름,6C S2 저장된 이름",
                     String.Join(",", rows.Select(Function(r) $"{r("dd_dup")}{r("dd_gubun")} {r("dd_code")} {If(r("dd_gubun") = "B", r("dd_etc2"), r("dd_myung"))}")))
        Assert.Equal("B P3 ", String.Join(",", clinic.History("00000002").Select(Function(r) $"{r("dd_gubun")} {r("dd_code")} {r("dd_etc2")}")))
        ' A visit with no source rows still gets one row: dd_dup 1, an empty dd_gubun and the
        ' current user name.
        Dim placeholder = Assert.Single(clinic.History("00000003"))
        Assert.Equal("1" & USERNAME, placeholder("dd_dup") & placeholder("dd_gubun") & placeholder("dd_username"))
    End Sub

    <Fact>
    Public Sub ConvWalksBackFromTheEndMonthAcrossAYear()
        Dim clinic As New Business("82", False, "jr202311", "jr202312", "jr202401")
        clinic.AddVisit(1, "2", "00000001", "20231105")
        clinic.AddVisit(1, "2", "00000001", "20231205")
        clinic.AddVisit(1, "2", "00000001", "20240105")
        ' Conv runs on a window that is never shown. The November visit lies before the start
        ' month 202312, so it stays out.
        Dim frm As New frmHistoryConv
        frm.chkAll.Checked = True
        frm.JItem.Saup = "82"
        frm.JItem.Weibgu = "2"

        frm.Conv("202312", "202401", "82", False)
        Assert.Equal({"20231205", "20240105"}, clinic.History("00000001").Select(Function(r) r("dd_ymd")))
    End Sub

    <Fact>
    Public Sub TableExistMakesAMissingMonthTableFromItsTemplate()
        Dim clinic As New Business("83", True)
        ' With create, jy202405 is made like hjinryo's jy, so it gains the hanbang column
        ' jy_hyul1.
        Assert.False(TableExist(myCon, "hjinryo", clinic.Db, "jy202405"))
        Assert.True(TableExist(myCon, "hjinryo", clinic.Db, "jy202405", True))
        Assert.Single(Rows($"SHOW COLUMNS FROM {clinic.Db}.jy202405 LIKE 'jy_hyul1'").Rows)
    End Sub

    <Fact>
    Public Sub HistoryTableNameSeekGroupsNeighbouringCharts()
        ' Charts 1 and 9999 share a table, and 10000 starts the next. An empty chart has Val 0, so
        ' it still gets a numbered table.
        Assert.Equal(HistoryTableNameSeek("00000001", False), HistoryTableNameSeek("00009999", False))
        Assert.NotEqual(HistoryTableNameSeek("00009999", False), HistoryTableNameSeek("00010000", False))
        Assert.Equal("h" & HistoryTableNameSeek("00000001", False), HistoryTableNameSeek("00000001", True))
        Assert.NotEqual("history", HistoryTableNameSeek("", False))
    End Sub

    <Fact>
    Public Sub GetDateFallsBackOnADateThatDoesNotParse()
        Assert.Equal(#1/31/2024#, getDate("20240131", Date.MinValue))
        ' 20240231 is not a real date, so the fallback is returned.
        Assert.Equal(#1/1/2000#, getDate("20240231", #1/1/2000#))
    End Sub
End Class
