' Copies visit records from the monthly jr tables of one business number and region into history
' over a date range. HistoryAdd unions the existing monthly tables into one query sorted by chart.
' It then passes each row to HistoryInsert, which runs MakeHistory on it.
Imports pelnodexModCommon.modCommon
Imports velvoTor.Controller
Imports velvoTor.Model

Public Class clsHistoryConv
    ''' <summary>
    ''' 처리관련 기록 History 테이블로 전환
    ''' </summary>
    ''' <param name="Saup">사업자번호</param>
    ''' <param name="Weibgu">외래지역</param>
    ''' <param name="Symd">시작일자 yyyyMMdd</param>
    ''' <param name="Eymd">종료일자 yyyyMMdd</param>
    ''' <param name="Chart">선택 : 차트번호</param>
    ''' <param name="Yuhyung">선택 : 유형</param>
    ''' <param name="Jinchal">선택 : 진찰료구분</param>
    ''' <param name="Hanbang">선택 : 한방여부</param>
    ''' <returns>완료여부</returns>
    Public Function HistoryAdd(Saup As String, Weibgu As String, Symd As String, Eymd As String,
                               Optional ByVal Chart As String = "", Optional ByVal Yuhyung As String = "",
                               Optional ByVal Jinchal As String = "", Optional ByVal Hanbang As Boolean = False) As Boolean
        ' The directory is used both to probe tables and to run the final query.
        Dim sHistoryDir As String = If(Hanbang, WSREC.MisDir, WSREC.JinryoDir) + Saup
        Dim dtSymd As Date = getDate(Symd, Date.MinValue)
        Dim dtEymd As Date = getDate(Eymd, Date.MinValue)

        ' For Date, Nothing equals Date.MinValue, the fallback given to getDate, so either date
        ' coming back as that fallback aborts.
        If dtSymd = Nothing OrElse dtEymd = Nothing Then
            Return False
        End If

        Dim dtMonth As Date = dtSymd
        Dim sbUniSql As New Text.StringBuilder
        Dim sQry As String
        Dim Tbl As DataTable
        Dim TableName As String
        ' Runs at least once and visits each month from start to end. Fixed-width yyyyMM strings
        ' compare correctly as text, so mid-January to early March probes three tables.
        Do
            TableName = String.Format("jr{0:yyyyMM}", dtMonth)
            If TableExists(sHistoryDir, TableName) Then
                If Not sbUniSql.ToString = "" Then
                    sbUniSql.AppendLine(vbCrLf + "UNION ALL")
                End If

                ' Each month's query filters on the whole start-to-end range and skips rows whose
                ' jr_dc is '1'.
                sQry = String.Format(vbCrLf + "				SELECT jr_chart, jr_saup, jr_weibgu, jr_yuhyung, jr_jinchal, jr_ymd, jr_chojae, jr_username
				FROM {0}
				WHERE jr_saup = '{1}'
				AND jr_weibgu = '{2}'
				AND jr_ymd >= '{3:yyyyMMdd}'
				AND jr_ymd <= '{4:yyyyMMdd}'
				AND jr_dc <> '1' ", TableName, SqlValue(Saup), SqlValue(Weibgu), dtSymd, dtEymd)

                If Chart <> "" Then
                    sQry += String.Format(vbCrLf + "				AND jr_chart = '{0}'", SqlValue(Chart))
                End If
                If Yuhyung <> "" Then
                    sQry += String.Format(vbCrLf + "				AND jr_yuhyung = '{0}'", SqlValue(Yuhyung))
                End If
                If Jinchal <> "" Then
                    sQry += String.Format(vbCrLf + "				AND jr_jinchal = '{0}'", SqlValue(Jinchal))
                End If
                sbUniSql.AppendLine(sQry)
            End If
            dtMonth = dtMonth.AddMonths(1)
        Loop While dtMonth.ToString("yyyyMM") <= dtEymd.ToString("yyyyMM")

        ' No table in the range existed.
        If sbUniSql.ToString = "" Then
            Return False
        End If

        sQry = String.Format(" SELECT * FROM ({0}) tbl ORDER BY jr_chart ", sbUniSql)
        Tbl = My_SELECT(myCon, sQry, sHistoryDir)

        ' Because rows are sorted by chart, the flag is True only on each chart's first row:
        ' charts A, A, B give True, False, True.
        If Tbl.Rows.Count > 0 Then
            Dim prevChart As String = ""
            For Each item As DataRow In Tbl.Rows
                Dim ChartNo As String = Trim(item("jr_chart") & "")
                HistoryInsert(item, Hanbang, prevChart <> ChartNo)
                prevChart = ChartNo
            Next
        End If

        Tbl.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Doubles backslashes and quotes for use inside a quoted SQL literal; Nothing is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function SqlValue(Value As String) As String
        If Value Is Nothing Then
            Return Value
        End If
        Return Value.Replace("\", "\\").Replace("'", "''")
    End Function

    Public Shared Sub HistoryInsert(Row As DataRow, Hanbang As Boolean, Optional HistoryTableCreate As Boolean = True)
        Dim jrModel As New JrModel(Row, Hanbang)

        Dim mkHistory As New MakeHistory(jrModel, Hanbang, HistoryTableCreate)
        mkHistory.Progress()
    End Sub

End Class
