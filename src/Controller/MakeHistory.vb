' Rebuilds the history rows of one visit, identified by the saup, weibgu, chart, yuhyung, jinchal
' and ymd fields of a JrModel, in a table whose name comes from HistoryTableNameSeek. Progress is
' the public entry point, and its order is required: the table is optionally created, the visit's
' old rows are deleted, rows are copied from the monthly jy, jc and js tables of the per-saup
' database, and a placeholder is written if nothing was copied. The dup field is shared by the
' three copy steps, so dd_dup numbers run on across them. The hanbang flag picks the directory,
' the history and sk tables, and the jy column layout.
Imports pelnodexModCommon
Imports pelnodexModCommon.modCommon

Namespace Controller
    Class MakeHistory
        ReadOnly jr As Model.JrModel
        ReadOnly hanbang, historyTableCreate As Boolean
        ''' <summary>
        ''' ddTbl is the history table written in WSREC.DBDir, dbName is the per-saup database the
        ''' monthly source tables are read from, and skTbl is the table searched for missing js
        ''' names.
        ''' </summary>
        ReadOnly ddTbl, skTbl, dbName As String
        ''' <summary>
        ''' Running dd_dup counter that goes up by one before each copied row is built, so 3 jy
        ''' rows, 2 jc rows and 1 js row get dd_dup 1 to 3, 4 to 5 and 6. It is never reset, so a
        ''' second Progress call on the same object continues from where the first stopped.
        ''' </summary>
        Dim dup As Integer = 0

        Public Sub New(jr As Model.JrModel, hanbang As Boolean, historyTableCreate As Boolean)
            Me.jr = jr
            Me.hanbang = hanbang
            Me.historyTableCreate = historyTableCreate
            ' The history table name depends on the chart as well as the flag, so it is fixed per
            ' visit when the object is built.
            ddTbl = HistoryTableNameSeek(jr.chart, hanbang)
            ' Source reads go to this per-saup database, while all writes and the sk lookup use
            ' WSREC.DBDir.
            dbName = If(hanbang, WSREC.MisDir, WSREC.JinryoDir) + jr.saup
            skTbl = If(hanbang, "hsk", "sk")
        End Sub

        Public Sub Progress()
            ' Deletion has to come before the inserts so a rerun replaces the visit's rows instead
            ' of adding to them, and the ETC step has to come last because it writes only when the
            ' earlier steps left no rows.
            CreateTable()
            DeleteHistory()

            ' This step is not wrapped, so an exception here ends Progress before the jc, js and
            ' placeholder steps run.
            InsertHistoryFromJy()

            ' Any exception from the jc or js step is swallowed so the remaining steps still run,
            ' and dup keeps any increments made before the failure.
            Try
                InsertHistoryFromJung()
            Catch
            End Try

            Try
                InsertHistoryFromJs()
            Catch
            End Try

            InsertHistoryFromETC()
        End Sub

        ''' <summary>
        ''' Makes a value fit inside a single-quoted SQL literal by doubling backslashes and then
        ''' single quotes, so it's becomes it''s and a\b becomes a\\b. Nothing gives an empty
        ''' literal.
        ''' </summary>
        Private Shared Function SqlEsc(value As String) As String
            If value Is Nothing Then Return ""
            Return value.Replace("\", "\\").Replace("'", "''")
        End Function

        Private Sub CreateTable()
            ' Runs only when the caller asks for it, passing hhistory or history according to the
            ' hanbang flag together with ddTbl and WSREC.DBDir.
            If (historyTableCreate = True) Then TableCreate(myCon, If(hanbang, "hhistory", "history"), WSREC.DBDir, ddTbl)
        End Sub

        Private Sub DeleteHistory()
            ' Removes every row with this visit's six-field key, whatever its gubun, so the
            ' inserts below start from an empty set for the visit.
            Dim sql As String = $"
			DELETE FROM {ddTbl} 
			WHERE dd_saup = '{SqlEsc(jr.saup)}' 
			AND dd_weibgu = '{SqlEsc(jr.weibgu)}' 
			AND dd_chart = '{SqlEsc(jr.chart)}' 
			AND dd_yuhyung = '{SqlEsc(jr.yuhyung)}' 
			AND dd_jinchal = '{SqlEsc(jr.jinchal)}' 
			AND dd_ymd = '{SqlEsc(jr.ymd)}' "

            My_EXECUTE(myCon, sql, WSREC.DBDir)
        End Sub

        Private Sub InsertHistoryFromJy()
            Dim insertQryList As New List(Of String)
            ' Source tables are monthly: the first six characters of ymd form the suffix, so a ymd
            ' of 12345678 reads jy123456 joined to jr123456.
            Dim jy As String = "jy" + Left(jr.ymd, 6)
            Dim jrTbl As String = "jr" + Left(jr.ymd, 6)
            ' The join brings in the jr row's jr_pulv. Rows whose jy_dc is '1' are skipped, and
            ' jy_dup order fixes the order of dd_dup.
            Dim sql As String = $"
			SELECT {jy}.*, jr_pulv FROM {jy} 
			INNER JOIN {jrTbl}
			ON jy_jrauto = jr_auto
			WHERE jy_saup = '{SqlEsc(Me.jr.saup)}' 
			AND jy_weibgu = '{SqlEsc(Me.jr.weibgu)}' 
			AND jy_chart = '{SqlEsc(Me.jr.chart)}' 
			AND jy_yuhyung = '{SqlEsc(Me.jr.yuhyung)}' 
			AND jy_jinchal = '{SqlEsc(Me.jr.jinchal)}' 
			AND jy_ymd = '{SqlEsc(Me.jr.ymd)}' 
			AND jy_dc <> '1' 
			ORDER BY jy_dup ASC "

            Dim dt As DataTable = My_SELECT(myCon, sql, dbName)

            If dt.Rows.Count > 0 Then
                For Each Row As DataRow In dt.Rows
                    ' A column absent from the result or NULL reads as Nothing, so text fields
                    ' become "" and the numeric CTypes below give 0.
                    Dim GetColumn = Function(ByVal Column As String) As Object
                                        If Row.Table.Columns.Contains(Column) AndAlso Not IsDBNull(Row(Column)) Then Return Row(Column)
                                        Return Nothing
                                    End Function

                    dup += 1
                    Dim ys_code = SqlEsc(Trim(GetColumn("jy_yscode") & ""))
                    Dim ys_myung = SqlEsc(GetStr(Trim(GetColumn("jy_myung") & ""), HangulType.NONE))
                    Dim ilto = CType(GetColumn("jy_ilto"), Double)
                    Dim haesu = CType(GetColumn("jy_haesu"), Integer)
                    Dim chongto = CType(GetColumn("jy_chongto"), Integer)
                    Dim yongbup = SqlEsc(GetStr(Trim(GetColumn("jy_yongbup") & ""), HangulType.NONE))
                    Dim gup = SqlEsc(Trim(GetColumn("jy_gu") & ""))
                    Dim wecode = SqlEsc(Trim(GetColumn("jy_wecode") & ""))
                    Dim gyobu = CType(GetColumn("jy_gyobu"), Integer)
                    Dim username = SqlEsc(Trim(GetColumn("jy_username") & ""))
                    Dim chamgo = SqlEsc(GetStr(Trim(GetColumn("jy_chamgo") & ""), HangulType.NONE))
                    Dim hcode = SqlEsc(Trim(GetColumn("jy_hcode") & ""))
                    Dim mcode = SqlEsc(Trim(GetColumn("jy_mcode") & ""))
                    ' milto and mcauto are written to dd_seq and dd_mcseq, not to columns with
                    ' matching names.
                    Dim milto = CType(GetColumn("jy_milto"), Double)
                    Dim mcauto = CType(GetColumn("jy_mcauto"), Integer)
                    Dim jgubun = SqlEsc(Trim(GetColumn("jy_jgubun") & ""))
                    Dim etc25 = SqlEsc(Trim(GetColumn("jy_etc25") & ""))

                    ' There are two column layouts. The plain one carries the pulv flag in
                    ' dd_etc2. The hanbang one adds basis, secode, chim and hyul1 to hyul3 and
                    ' leaves dd_etc1 and dd_etc2 empty. Both mark their rows with gubun B.
                    If hanbang = False Then
                        Dim jr_pulv As String = ""

                        ' A jy_notpulv of '1' takes priority and gives '2'; otherwise a joined
                        ' jr_pulv of '1' gives '1'; anything else leaves the flag empty.
                        If (Trim(GetColumn("jy_notpulv") & "") = "1") Then
                            jr_pulv = "2"
                        ElseIf (Trim(GetColumn("jr_pulv") & "") = "1") Then
                            jr_pulv = "1"
                        End If
                        insertQryList.Add($"
					(
					'{SqlEsc(Me.jr.saup)}', '{SqlEsc(Me.jr.weibgu)}', '{SqlEsc(Me.jr.chart)}', '{SqlEsc(Me.jr.yuhyung)}', '{SqlEsc(Me.jr.jinchal)}',
					'{SqlEsc(Me.jr.ymd)}', {dup}, '{SqlEsc(Me.jr.chojae)}', 'B', '{ys_code}', 
					'{ys_myung}', {ilto}, {haesu}, {chongto}, '{yongbup}',
					'{gup}', '{wecode}', {gyobu}, '{username}', '{chamgo}', 
					'{hcode}', '{mcode}', {milto}, {mcauto},
					'', '{jr_pulv}', '{jgubun}', '{etc25}'
					) ")
                    Else
                        Dim basis = SqlEsc(Trim(GetColumn("jy_basis") & ""))
                        Dim secode = SqlEsc(Trim(GetColumn("jy_secode") & ""))
                        Dim chim = SqlEsc(Trim(GetColumn("jy_chim") & ""))
                        Dim hyul1 = SqlEsc(Trim(GetColumn("jy_hyul1") & ""))
                        Dim hyul2 = SqlEsc(Trim(GetColumn("jy_hyul2") & ""))
                        Dim hyul3 = SqlEsc(Trim(GetColumn("jy_hyul3") & ""))


                        insertQryList.Add($"
					(
					'{SqlEsc(Me.jr.saup)}', '{SqlEsc(Me.jr.weibgu)}', '{SqlEsc(Me.jr.chart)}', '{SqlEsc(Me.jr.yuhyung)}', '{SqlEsc(Me.jr.jinchal)}',
					'{SqlEsc(Me.jr.ymd)}', {dup}, '{SqlEsc(Me.jr.chojae)}', 'B', '{ys_code}', 
					'{ys_myung}', {ilto}, {haesu}, {chongto}, '{yongbup}',
					'{gup}', '{wecode}', {gyobu}, '{username}', '{chamgo}', 
					'{hcode}', '{mcode}', {milto}, {mcauto}, '{basis}',
					'{secode}', '{chim}', '{hyul1}', '{hyul2}', '{hyul3}',
					'', '', '{jgubun}', '{etc25}'
					) ")
                    End If
                Next

                ' All rows go into one multi-row MySQL REPLACE INTO, which deletes any existing
                ' row sharing a primary or unique key before inserting. Each column list must
                ' match the tuple order built above for the same branch.
                If hanbang = False Then
                    sql = $"
					REPLACE INTO {ddTbl}(
					dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, 
					dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code,
					dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup, 
					dd_gupyeo, dd_yewe, dd_gyobu, dd_username, dd_chamgo, 
					dd_hcode, dd_mcode, dd_seq, dd_mcseq, 
					dd_etc1, dd_etc2, dd_etc3, dd_etc4
					) VALUES "
                    sql += String.Join(",", insertQryList)
                Else
                    sql = $"
					REPLACE INTO {ddTbl}(
					dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal, 
					dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code,
					dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup, 
					dd_gupyeo, dd_yewe, dd_gyobu, dd_username, dd_chamgo, 
					dd_hcode, dd_mcode, dd_seq, dd_mcseq, dd_basis, 
					dd_secode, dd_chim, dd_hyul1, dd_hyul2, dd_hyul3,
					dd_etc1, dd_etc2, dd_etc3, dd_etc4
					) VALUES "
                    sql += String.Join(",", insertQryList)
                End If

                ' The rows are written to WSREC.DBDir, not to dbName where they were read.
                My_EXECUTE(myCon, sql, WSREC.DBDir)
                insertQryList.Clear()
            End If
            dt.Dispose()
        End Sub

        Private Sub InsertHistoryFromJung()
            Dim insertQryList As New List(Of String)
            ' Uses the same monthly suffix as the jy step, and rows whose jc_chgubun is '2' are
            ' excluded.
            Dim jc As String = "jc" + Left(jr.ymd, 6)
            ' Ordering by chgubun first groups the rows, so each chgubun group gets consecutive
            ' dd_dup values.
            Dim sql As String = $"
			SELECT jc_chgubun, jc_spcode, jc_chamgo, jc_username FROM {jc} 
			WHERE jc_saup = '{SqlEsc(jr.saup)}' 
			AND jc_weibgu = '{SqlEsc(jr.weibgu)}' 
			AND jc_chart = '{SqlEsc(jr.chart)}' 
			AND jc_yuhyung = '{SqlEsc(jr.yuhyung)}' 
			AND jc_jinchal = '{SqlEsc(jr.jinchal)}' 
			AND jc_ymd = '{SqlEsc(jr.ymd)}' 
			AND jc_chgubun <> '2' 
			ORDER BY jc_chgubun ASC, jc_dup ASC "

            Dim dt As DataTable = My_SELECT(myCon, sql, dbName)

            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    dup += 1
                    ' A chgubun of '1' maps to gubun A, and every other remaining value maps to D.
                    Dim chgubun As String = If(Trim(dr("jc_chgubun") & "") = "1", "A", "D")
                    Dim spcode = SqlEsc(Trim(dr("jc_spcode") & ""))
                    Dim chamgo = SqlEsc(GetStr(Trim(dr("jc_chamgo") & ""), HangulType.NONE))
                    Dim username = SqlEsc(Trim(dr("jc_username") & ""))
                    ' spcode goes to dd_code and chamgo to dd_myung, while the columns from
                    ' dd_ilto to dd_gyobu get empty strings.
                    insertQryList.Add($"
					(
					'{SqlEsc(jr.saup)}', '{SqlEsc(jr.weibgu)}', '{SqlEsc(jr.chart)}', '{SqlEsc(jr.yuhyung)}', '{SqlEsc(jr.jinchal)}',
					'{SqlEsc(jr.ymd)}', {dup} , '{SqlEsc(jr.chojae)}', '{chgubun}', '{spcode}',
					'{chamgo}', '', '', '', '',
					'', '', '', '{username}' )")
                Next

                sql = $" 
				REPLACE INTO {ddTbl}(
				dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal,
				dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code,
				dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup,
				dd_gupyeo, dd_yewe, dd_gyobu, dd_username 
				) VALUES "
                sql += String.Join(",", insertQryList)

                My_EXECUTE(myCon, sql, WSREC.DBDir)
                insertQryList.Clear()
            End If
            dt.Dispose()
        End Sub

        Private Sub InsertHistoryFromJs()
            Dim insertQryList As New List(Of String)
            Dim js As String = "js" + Left(jr.ymd, 6)
            Dim sql As String = $"
			SELECT js_skcode, js_etc4, js_specialCode, js_part, js_username, js_kwamok, js_result, js_sanghae FROM {js}
			WHERE js_saup = '{SqlEsc(jr.saup)}' 
			AND js_weibgu = '{SqlEsc(jr.weibgu)}' 
			AND js_chart = '{SqlEsc(jr.chart)}' 
			AND js_yuhyung = '{SqlEsc(jr.yuhyung)}' 
			AND js_jinchal = '{SqlEsc(jr.jinchal)}' 
			AND js_ymd = '{SqlEsc(jr.ymd)}' 
			ORDER BY js_dup ASC "

            Dim dt As DataTable = My_SELECT(myCon, sql, dbName)

            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    dup += 1

                    Dim sk_code = SqlEsc(Trim(dr("js_skcode") & ""))
                    Dim sk_kormyung = SqlEsc(GetStr(Trim(dr("js_etc4") & ""), HangulType.NONE))
                    Dim specialCode = SqlEsc(Trim(dr("js_specialCode") & ""))
                    Dim part = SqlEsc(Trim(dr("js_part") & ""))
                    Dim username = SqlEsc(Trim(dr("js_username") & ""))
                    Dim kwamok = SqlEsc(Trim(dr("js_kwamok") & ""))
                    Dim result = SqlEsc(Trim(dr("js_result") & ""))
                    Dim sanghae = SqlEsc(Trim(dr("js_sanghae") & ""))

                    ' When the row has no name, the sk table is searched by code for the entry
                    ' with the latest sk_ymd not after the visit's ymd. If nothing matches, the
                    ' name stays empty. sk_code is already escaped, so it is concatenated as it
                    ' is.
                    If Trim(sk_kormyung) = "" Then
                        ' Reusing sql here does no harm because the REPLACE statement is rebuilt
                        ' after the loop.
                        sql = $"
						SELECT sk_kormyung FROM {skTbl} 
						WHERE sk_code = '" + sk_code + "'
						AND sk_ymd <= '" + SqlEsc(jr.ymd) + "' 
						ORDER BY sk_ymd DESC "

                        Dim dt2 As DataTable = My_SELECT(myCon, sql, WSREC.DBDir)
                        If (dt2.Rows.Count > 0) Then sk_kormyung = SqlEsc(GetStr(Trim(dt2.Rows(0)("sk_kormyung") & ""), HangulType.NONE))
                        dt2.Dispose()
                    End If

                    ' This tuple uses the columns differently: dd_ilto takes the first six
                    ' characters of ymd and dd_haesu its last two. kwamok, result and sanghae fill
                    ' dd_chongto, dd_yongbup and dd_gupyeo, part goes to dd_gyobu, and specialCode
                    ' goes to dd_chamgo. All rows get gubun C.
                    insertQryList.Add(
					"
					(
					'" + SqlEsc(jr.saup) + "', '" + SqlEsc(jr.weibgu) + "', '" + SqlEsc(jr.chart) + "', '" + SqlEsc(jr.yuhyung) + "', '" + SqlEsc(jr.jinchal) + "', 
					'" + SqlEsc(jr.ymd) + "', " & dup & ", '" + SqlEsc(jr.chojae) + "', 'C', '" + sk_code + "',
					'" + sk_kormyung + "', '" + SqlEsc(Left(jr.ymd, 6)) + "', '" + SqlEsc(Right(jr.ymd, 2)) + "', '" + kwamok + "', '" + result + "',
					'" + sanghae + "', '', '" + part + "', '" + username + "', '" + specialCode + "' 
					) "
                    )
                Next

                sql = $"
				REPLACE INTO {ddTbl}(
				dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal,
				dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code,
				dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup,
				dd_gupyeo, dd_yewe, dd_gyobu, dd_username, dd_chamgo
				) VALUES "
                sql += String.Join(",", insertQryList)

                My_EXECUTE(myCon, sql, WSREC.DBDir)
                insertQryList.Clear()
            End If
            dt.Dispose()
        End Sub

        Private Sub InsertHistoryFromETC()
            ' Checks whether any earlier step left a row for this visit.
            Dim sql As String = $"
			SELECT 1 FROM {ddTbl} 
			WHERE dd_saup = '{SqlEsc(jr.saup)}' 
			AND dd_weibgu = '{SqlEsc(jr.weibgu)}' 
			AND dd_chart = '{SqlEsc(jr.chart)}' 
			AND dd_yuhyung = '{SqlEsc(jr.yuhyung)}' 
			AND dd_jinchal = '{SqlEsc(jr.jinchal)}' 
			AND dd_ymd = '{SqlEsc(jr.ymd)}' "

            Dim dt As DataTable = My_SELECT(myCon, sql, WSREC.DBDir)

            ' With no rows, one placeholder row is written with dd_dup 1 and an empty gubun and
            ' code, so the visit still has a history entry. Its username comes from USERNAME, not
            ' from jr.userName.
            If dt.Rows.Count = 0 Then
                sql = $"
				REPLACE INTO {ddTbl}(
				dd_saup, dd_weibgu, dd_chart, dd_yuhyung, dd_jinchal,
				dd_ymd, dd_dup, dd_chojae, dd_gubun, dd_code, 
				dd_myung, dd_ilto, dd_haesu, dd_chongto, dd_yongbup,
				dd_gupyeo, dd_yewe, dd_gyobu, dd_username 
				) VALUES ( 
				'{SqlEsc(jr.saup)}', '{SqlEsc(jr.weibgu)}', '{SqlEsc(jr.chart)}', '{SqlEsc(jr.yuhyung)}', '{SqlEsc(jr.jinchal)}',
				'{SqlEsc(jr.ymd)}', 1, '{SqlEsc(jr.chojae)}', '', '',
				'', '', '', '', '',
				'', '', '', '{SqlEsc(USERNAME)}' ) "

                My_EXECUTE(myCon, sql, WSREC.DBDir)
            End If
            dt.Dispose()
        End Sub
    End Class
End Namespace
