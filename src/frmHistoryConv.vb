' Builds past-history records month by month for one Saup value and a chart range. ConvJogunCheck
' validates the form and fills JItem, then Conv walks from the end month back to the start month.
' For each month whose jr table exists, HistoryAdd or HistoryAdd_Han reads that month's rows and
' passes each one to clsHistoryConv.HistoryInsert while updating the progress bar and labels. The
' month table names and DBName are form fields that Conv sets before each read, so the read
' methods work only when called from inside Conv. Every query goes through myCon.
Imports pelnodexModCommon.modCommon
Imports MySql.Data.MySqlClient

Public Class frmHistoryConv
    ''' <summary>
    ''' Record of seven string fields; HistoryClear resets each one to an empty string.
    ''' </summary>
    Private Structure History
        Public Saup As String
        Public Weibgu As String
        Public Chart As String
        Public Yuhyung As String
        Public Jinchal As String
        Public Ymd As String
        Public Chojae As String
    End Structure
    ''' <summary>
    ''' Selection state filled by ConvJogunCheck; the queries read its Saup and Weibgu fields.
    ''' </summary>
    Friend Structure JinItem
        Dim Saup As String
        Dim Nonyn As String
        Dim Weibgu As String
        Dim DName As String
        Dim SaupName As String
    End Structure

    ''' <summary>
    ''' Month table names that Conv rebuilds for each month it visits, such as jr202401 for month
    ''' 202401; HistoryAdd and HistoryAdd_Han read JrTable.
    ''' </summary>
    Public JrTable As String
    Public JcTable As String
    Public JsTable As String
    Public JnTable As String
    Public JyTable As String
    Public KbTable As String
    Friend JItem As JinItem
    ''' <summary>
    ''' Database name that Conv sets and that the row queries pass to My_SELECT.
    ''' </summary>
    Dim DBName As String

    Private Sub HistoryClear(ByRef Dd As History)
        Dd.Saup = ""
        Dd.Weibgu = ""
        Dd.Chart = ""
        Dd.Yuhyung = ""
        Dd.Jinchal = ""
        Dd.Ymd = ""
        Dd.Chojae = ""
    End Sub

    Private Sub chkAll_CheckValueChanged(sender As Object, e As EventArgs) Handles chkAll.CheckValueChanged
        ' Checked means every chart, so the fields are filled with the widest eight-digit bounds
        ' and locked; the queries then leave out the chart filter entirely.
        If Me.chkAll.CheckState = CheckState.Checked Then
            Me.txtSChart.Text = "00000000"
            Me.txtEChart.Text = "99999999"
            Me.txtSChart.Enabled = False
            Me.txtEChart.Enabled = False
            Me.dtpSym.Focus()
        Else
            Me.txtSChart.Text = ""
            Me.txtEChart.Text = ""
            Me.txtSChart.Enabled = True
            Me.txtEChart.Enabled = True
            Me.txtSChart.Focus()
        End If

    End Sub

    Private Sub frmHistoryConv_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears myCon, the connection every query on this form uses.
        myCon = Nothing
    End Sub

    Private Sub frmHistoryConv_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sSql As String
        Dim dt As DataTable
        sSql = " SELECT DISTINCT doctor_saup FROM doctor "
        sSql = sSql & " ORDER BY doctor_saup ASC "

        dt = My_SELECT(myCon, sSql)
        ' With no rows, the combo is disabled and the method returns early, so the default months
        ' below are not set.
        If dt.Rows.Count = 0 Then
            Me.cmbSaup.Enabled = False
            Exit Sub
        End If

        ' Keys are the distinct values from the query, so Add sees no repeated key; the shown text
        ' appends a suffix to the code.
        Dim myDic As New Dictionary(Of String, String)
        For Each row As DataRow In dt.Rows
            myDic.Add(row.Item("doctor_saup"), row.Item("doctor_saup") & " 사업자")
        Next

        Me.cmbSaup.DataSource = New BindingSource(myDic, Nothing)
        Me.cmbSaup.DisplayMember = "Value"
        Me.cmbSaup.ValueMember = "Key"

        Me.cmbSaup.SelectedIndex = 0

        ' A single choice leaves nothing to pick, so the combo is locked.
        If cmbSaup.Items.Count < 2 Then Me.cmbSaup.Enabled = False

        dtpSym.Text = Format(Now(), "yyyy-MM")
        dtpEym.Text = Format(Now(), "yyyy-MM")

    End Sub

    Private Sub txtSChart_Enter(sender As Object, e As EventArgs) Handles txtSChart.Enter
        txtSChart.SelectionStart = 0
        txtSChart.SelectionLength = txtSChart.Text.Length
    End Sub

    Private Sub txtSChart_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSChart.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Down
                ' Focus moves on only when the field has text, so an empty bound cannot be skipped
                ' by keyboard.
                If Me.txtSChart.Text.Length > 0 Then
                    Me.txtEChart.Focus()
                    Exit Sub
                End If
            Case Keys.Up
                If Me.txtSChart.Text.Length > 0 Then
                    Me.cmbSaup.Focus()
                    Exit Sub
                End If
        End Select
    End Sub

    Private Sub txtSChart_Leave(sender As Object, e As EventArgs) Handles txtSChart.Leave
        If Me.txtSChart.Text.Length > 0 Then
            Dim sChart = Trim(Me.txtSChart.Text)
            ' Numeric input is padded to eight digits, for example 123 becomes 00000123, so string
            ' comparison here and in the SQL matches numeric order; other text is only trimmed.
            If IsNumeric(sChart) Then
                Me.txtSChart.Text = Format(Val(sChart), "00000000")
            Else
                Me.txtSChart.Text = sChart
            End If
        End If
    End Sub

    Private Sub txtEChart_Enter(sender As Object, e As EventArgs) Handles txtEChart.Enter
        txtEChart.SelectionStart = 0
        txtEChart.SelectionLength = txtEChart.Text.Length
    End Sub

    Private Sub txtEChart_Leave(sender As Object, e As EventArgs) Handles txtEChart.Leave
        If Me.txtEChart.Text.Length > 0 Then
            Dim eChart = Trim(Me.txtEChart.Text)
            If IsNumeric(eChart) Then
                Me.txtEChart.Text = Format(Val(eChart), "00000000")
            Else
                Me.txtEChart.Text = eChart
            End If
        End If
    End Sub

    Private Sub txtEChart_KeyDown(sender As Object, e As KeyEventArgs) Handles txtEChart.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Down
                If Me.txtEChart.Text.Length > 0 Then
                    Me.dtpSym.Focus()
                    Exit Sub
                End If
            Case Keys.Up
                If Me.txtEChart.Text.Length > 0 Then
                    Me.txtSChart.Focus()
                    Exit Sub
                End If
        End Select
    End Sub

    Private Sub dtpSym_KeyDown(sender As Object, e As KeyEventArgs) Handles dtpSym.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Down
                Me.dtpEym.Focus()
        End Select
    End Sub

    Private Sub btnEnd_Click(sender As Object, e As EventArgs) Handles btnEnd.Click
        If btnEnd.Enabled = True Then
            Me.Close()
        End If
    End Sub

    Friend Sub Conv(ByVal Sym As String, ByVal Eym As String, ByVal Saup As String, ByVal Hanbang As Boolean, _
                    Optional ByVal sChart As String = Nothing, Optional ByVal eChart As String = Nothing)
        Dim myYear As String, myMonth As String
        Dim Cym As String
        Dim jinTable As String
        ' Hanbang chooses both the directory prefix and the h-prefixed table group passed to
        ' TableExist.
        DBName = If(Hanbang, WSREC.MisDir, WSREC.JinryoDir) & Saup
        Cym = Eym
        jinTable = If(Hanbang, "h", "") & "jinryo"

        ' Cym and Sym are six-digit yyyyMM strings, so string comparison orders them like numbers
        ' and the loop runs from Eym back to Sym inclusive.
        Do While Cym >= Sym

            ' Lets the form repaint and handle input during long runs; btnConv_Click disables the
            ' button for that reason.
            Application.DoEvents()

            myYear = Microsoft.VisualBasic.Left(Cym, 4)
            myMonth = Microsoft.VisualBasic.Mid(Cym, 5, 2)

            JrTable = "jr" & Cym
            JcTable = "jc" & Cym
            JsTable = "js" & Cym
            JnTable = "jn" & Cym
            JyTable = "jy" & Cym
            KbTable = "kb" & Cym

            ' Only the jr table decides whether a month is processed; the other five names go to
            ' TableExist with an extra True argument and their results are ignored.
            If TableExist(myCon, jinTable, DBName, JrTable) Then
                Call TableExist(myCon, jinTable, DBName, JcTable, True)
                Call TableExist(myCon, jinTable, DBName, JsTable, True)
                Call TableExist(myCon, jinTable, DBName, JnTable, True)
                Call TableExist(myCon, jinTable, DBName, JyTable, True)
                Call TableExist(myCon, jinTable, DBName, KbTable, True)

                If Hanbang = True Then
                    HistoryAdd_Han(Cym, sChart, eChart)
                Else
                    HistoryAdd(Cym, sChart, eChart)
                End If


            End If

            ' The string month is converted to a number; for Cym 202401, month 01 becomes 0, so
            ' the year drops to 2023 and month 12 gives the next Cym of 202312.
            myMonth = myMonth - 1
            If myMonth < 1 Then
                myYear = myYear - 1
                myMonth = 12
            End If
            Cym = Format(Val(myYear), "0000") & Format(Val(myMonth), "00")

        Loop

    End Sub

    Private Sub btnConv_Click(sender As Object, e As EventArgs) Handles btnConv.Click
        If ConvJogunCheck() = False Then
            Exit Sub
        End If

        Dim Sym = Replace(dtpSym.Text, "-", "")
        Dim Eym = Replace(dtpEym.Text, "-", "")
        Dim sChart = Trim(txtSChart.Text)
        Dim eChart = Trim(txtEChart.Text)
        Dim Saup As String = cmbSaup.SelectedValue
        ' Hanbang is read from the setup record indexed by the numeric value of Saup.
        Dim Hanbang = (WKSREC(Val(Saup)).kSetup11 = "Y")
        ' Conv lets the form handle input, so the button stays off until it returns.
        btnConv.Enabled = False
        ' The month whose processing throws stops the whole run; Exit Sub skips the completion
        ' message, but Finally still turns the button back on.
        Try
            Call Conv(Sym, Eym, Saup, Hanbang, sChart, eChart)
        Catch ex As Exception
            ' A month that failed is told, and the run is not reported as completed.
            Msg(ex.Message)
            Exit Sub
        Finally
            btnConv.Enabled = True
        End Try

        Msg("변환이 완료되었습니다.")
    End Sub

    Private Sub HistoryAdd(ByVal Cym As String, ByVal sChart As String, ByVal eChart As String)
        Dim rs As DataTable
        Dim query As String
        Dim SumCount As Long, CntCount As Long
        Dim sHistoryTable As String = ""
        Dim ddTable As String
        query = " SELECT * FROM " & JrTable & " "
        ' JItem was filled by ConvJogunCheck during this click, so Saup and Weibgu match the form
        ' at the time of the click.
        query = query & " WHERE jr_saup = '" & MySqlHelper.EscapeString(JItem.Saup) & "' "
        query = query & " AND jr_weibgu = '" & JItem.Weibgu & "' "
        ' When chkAll is checked the chart range is not used, so every chart for the Saup and
        ' Weibgu is read.
        If Me.chkAll.CheckState = CheckState.Unchecked Then
            query = query & " AND jr_chart >= '" & MySqlHelper.EscapeString(sChart) & "' "
            query = query & " AND jr_chart <= '" & MySqlHelper.EscapeString(eChart) & "' "
        End If
        query = query & " AND jr_dc <> '1' "
        ' Ordering by chart first keeps rows that share a history table next to each other, which
        ' the table-change flag in the loop relies on.
        query = query & " ORDER BY jr_chart ASC, jr_yuhyung ASC, jr_jinchal ASC, jr_dd ASC "

        rs = My_SELECT(myCon, query, DBName)
        If rs.Rows.Count = 0 Then
            rs = Nothing
            Exit Sub
        End If

        ' The bar's range equals the row count, so one step per row ends exactly at the maximum.
        SumCount = rs.Rows.Count
        Bar.Value = 0
        Bar.Maximum = SumCount

        lblIb.Text = "History"
        ' Val turns 202401 into a number that the digit pattern splits into 2024 and 01 around the
        ' literal text.
        lblStatus.Text = Format(Val(Cym), "0000년 00월") & " 과거내역생성"

        CntCount = 0
        For Each dRow As DataRow In rs.Rows

            Application.DoEvents()

            CntCount += 1

            Dim sRowChart = Trim(dRow.Item("jr_chart") & "")
            Dim sYuhyung = Trim(dRow.Item("jr_yuhyung") & "")
            Dim sYmd = Trim(dRow.Item("jr_ymd") & "")
            ' sHistoryTable holds the previous row's table name and starts empty, so the third
            ' HistoryInsert argument is True whenever this row's table differs from the one before
            ' it.
            ddTable = HistoryTableNameSeek(sRowChart, False)

            clsHistoryConv.HistoryInsert(dRow, False, sHistoryTable <> ddTable)

            sHistoryTable = ddTable

            lblinfo.Text = sRowChart & "-" & sYuhyung & " " & Format(Val(sYmd), "0000/00/00")

            Bar.Value += 1
            ' The percentage is rounded by CLng; for 3 of 8 rows, 37.5 becomes 38.
            Bar.Text = CLng((CntCount / SumCount) * 100) & "%"

        Next
        rs = Nothing
    End Sub

    ''' <summary>
    ''' Returns False and moves focus to the offending control on the first failed check; the chart
    ''' and month bounds are compared as trimmed strings, which holds because the chart fields are
    ''' padded on Leave.
    ''' </summary>
    Private Function ConvJogunCheck() As Boolean
        Dim sChart As String
        Dim eChart As String
        Dim Eym As String
        Dim Sym As String
        With JItem
            .Saup = cmbSaup.SelectedValue
            If Trim(.Saup) = "" Then
                Msg("사업자코드를 확인하세요.!!")
                cmbSaup.Focus()
                Return False
            End If
            .DName = "jr"
            ' optWe checked gives Weibgu 2, otherwise 1; the row queries filter on this value.
            If Me.optWe.CheckState = CheckState.Checked Then
                .Weibgu = "2"
            Else
                .Weibgu = "1"
            End If
            sChart = Trim(Me.txtSChart.Text)
            eChart = Trim(Me.txtEChart.Text)
            If Trim(sChart) = "" Then
                Msg("시작차트를 확인하세요.!!")
                txtSChart.Focus()
                Return False
            ElseIf Trim(eChart) = "" Then
                Msg("종료차트를 확인하세요.!!")
                txtEChart.Focus()
                Return False
            ElseIf Trim(sChart) > Trim(eChart) Then
                Msg("차트번호를 확인하세요.!!")
                txtSChart.Focus()
                Return False
            End If
            Sym = Replace(Me.dtpSym.Text, "-", "")
            Eym = Replace(Me.dtpEym.Text, "-", "")
            If Trim(Sym) > Trim(Eym) Then
                Msg("시작년월이 종료년월보다 더 큽니다..!!")
                dtpSym.Focus()
                Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Same steps as HistoryAdd, except that it passes True to HistoryTableNameSeek and
    ''' HistoryInsert and shows a different status text.
    ''' </summary>
    Private Sub HistoryAdd_Han(ByVal Cym As String, ByVal sChart As String, ByVal eChart As String)
        Dim rs As DataTable
        Dim query As String
        Dim SumCount As Long, CntCount As Long
        Dim sHistoryTable As String = ""
        Dim ddTable As String
        query = " SELECT * FROM " & JrTable & " "
        query = query & " WHERE jr_saup = '" & MySqlHelper.EscapeString(JItem.Saup) & "' "
        query = query & " AND jr_weibgu = '" & JItem.Weibgu & "' "
        If Me.chkAll.CheckState = CheckState.Unchecked Then
            query = query & " AND jr_chart >= '" & MySqlHelper.EscapeString(sChart) & "' "
            query = query & " AND jr_chart <= '" & MySqlHelper.EscapeString(eChart) & "' "
        End If
        query = query & " AND jr_dc <> '1' "
        query = query & " ORDER BY jr_chart ASC, jr_yuhyung ASC, jr_jinchal ASC, jr_dd ASC "

        rs = My_SELECT(myCon, query, DBName)
        If rs.Rows.Count = 0 Then
            rs = Nothing
            Exit Sub
        End If

        SumCount = rs.Rows.Count
        Bar.Value = 0
        Bar.Maximum = SumCount

        lblIb.Text = "History"
        lblStatus.Text = Format(Val(Cym), "0000년 00월") & " 한방 과거내역생성"

        CntCount = 0
        For Each dRow As DataRow In rs.Rows

            Application.DoEvents()

            CntCount += 1

            Dim sRowChart = Trim(dRow.Item("jr_chart") & "")
            Dim sYuhyung = Trim(dRow.Item("jr_yuhyung") & "")
            Dim sYmd = Trim(dRow.Item("jr_ymd") & "")
            ' Passing True picks the table naming used for Hanbang rows, so the change flag below
            ' compares names within that set.
            ddTable = HistoryTableNameSeek(sRowChart, True)

            clsHistoryConv.HistoryInsert(dRow, True, sHistoryTable <> ddTable)

            sHistoryTable = ddTable

            lblinfo.Text = sRowChart & "-" & sYuhyung & " " & Format(Val(sYmd), "0000/00/00")

            Bar.Value += 1
            Bar.Text = CLng((CntCount / SumCount) * 100) & "%"

        Next
        rs = Nothing
    End Sub

    Private Sub AlterHistory(ByVal ddTable As String)
        ' Any error from the ALTER, such as a column that already exists, is skipped and the
        ' method continues.
        On Error Resume Next
        ' Adds nine columns in one statement, each with a single-space default.
        Dim query As String = " ALTER TABLE " & ddTable & " "
        query = query & " ADD dd_basis VARCHAR(1) DEFAULT ' ', "
        query = query & " ADD dd_secode VARCHAR(8) DEFAULT ' ', "
        query = query & " ADD dd_chim VARCHAR(1) DEFAULT ' ', "
        query = query & " ADD dd_hyul1 VARCHAR(9) DEFAULT ' ', "
        query = query & " ADD dd_hyul2 VARCHAR(9) DEFAULT ' ', "
        query = query & " ADD dd_hyul3 VARCHAR(9) DEFAULT ' ', "
        query = query & " ADD dd_etc1 VARCHAR(255) DEFAULT ' ', "
        query = query & " ADD dd_etc2 VARCHAR(255) DEFAULT ' ', "
        query = query & " ADD dd_etc3 VARCHAR(255) DEFAULT ' ' "
        Call My_EXECUTE(myCon, query)
        On Error GoTo 0
    End Sub
End Class
