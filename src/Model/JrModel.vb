' Holds the six key fields of one visit, plus chojae and userName, read from a jr row. MakeHistory
' filters its source tables by these key fields and also uses them as the key of the history rows
' it writes.
Namespace Model
    Public Structure JrModel
        Dim saup As String
        Dim weibgu As String
        Dim chart As String
        Dim yuhyung As String
        Dim jinchal As String
        Dim ymd As String
        Dim chojae As String
        Dim userName As String

        Sub New(Row As DataRow, hanbang As Boolean)
            Dim GetColumnValue = Function(ByVal colNm) As Object
                                     ' A column absent from the row yields Nothing, which & ""
                                     ' turns into an empty string, so each field ends up as a
                                     ' trimmed string rather than Nothing.
                                     If Row.Table.Columns.Contains(colNm) = False Then Return Nothing
                                     Return Row(colNm)
                                 End Function

            Me.saup = Trim(GetColumnValue("jr_saup") & "")
            Me.weibgu = Trim(GetColumnValue("jr_weibgu") & "")
            Me.chart = Trim(GetColumnValue("jr_chart") & "")
            Me.yuhyung = Trim(GetColumnValue("jr_yuhyung") & "")
            Me.jinchal = Trim(GetColumnValue("jr_jinchal") & "")
            Me.ymd = Trim(GetColumnValue("jr_ymd") & "")
            Me.chojae = Trim(GetColumnValue("jr_chojae") & "")
            Me.userName = Trim(GetColumnValue("jr_username") & "")
        End Sub
    End Structure
End Namespace
