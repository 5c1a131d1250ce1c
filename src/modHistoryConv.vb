' Loads the database connection, then either opens the history conversion form for interactive use
' or runs the conversion unattended over every business code in the doctor table. In batch mode
' the shared form instance is reused for each run, with its job fields rewritten before each Conv
' call. Errors go to standard error and set exit code 1 instead of raising dialogs.
Imports System.Windows.Forms
Imports pelnodexModCommon.modCommon

Module modHistoryConv
    Public Sub Main()
        Dim Args() As String = System.Environment.GetCommandLineArgs()

        Dim frmh As New frmHistoryConv
        frmh.chkAll.Checked = True
        ' If loading fails, End stops the process before any form or query runs.
        If DbConLoad(True) = False Then
            End
            Exit Sub
        End If

        ' Args(0) is the executable path, so 0 means no user arguments and 2 means exactly two;
        ' any other count ends without work.
        If UBound(Args) = 0 Then
            frmh.ShowDialog()
        ElseIf UBound(Args) = 2 Then
            Try

                '숨은프로그램으로 일괄 수행을 합니다
                Dim DocList As New Dictionary(Of String, Boolean)
                Dim SQL As String = " SELECT doctor_saup, doctor_kwamok FROM doctor "
                ' Grouping by business code keeps the keys unique, so DocList.Add cannot hit a
                ' duplicate key.
                SQL = SQL & " GROUP BY doctor_saup "

                Dim Dt As DataTable = My_SELECT(myCon, SQL, WSREC.DBDir)
                If Dt.Rows.Count > 0 Then
                    For Each Row As DataRow In Dt.Rows
                        Dim Saup As String = Trim(Row("doctor_saup") & "") '사번
                        ' Code 80 or above gives True; a blank or non-numeric code gives Val 0, so
                        ' False.
                        Dim Hanbang As Boolean = Val(Trim(Row("doctor_kwamok") & "")) >= 80  '과목코드
                        DocList.Add(Saup, Hanbang)
                    Next
                End If

                For Each doc As String In DocList.Keys
                    Dim Hanbang As Boolean = DocList(doc)
                    ' Every business code is converted twice, with Weibgu 1 and then 2.
                    For I As Integer = 1 To 2

                        With frmh
                            .JItem.Saup = doc
                            .JItem.Weibgu = I
                            .JItem.DName = "jr"

                            ' A failed run is told and fails the exit status; the other runs go on.
                            Try
                                .Conv(Args(1), Args(2), doc, Hanbang, Nothing, Nothing)
                            Catch ex As Exception
                                Console.Error.WriteLine(doc & " : " & ex.Message)
                                Environment.ExitCode = 1
                            End Try
                        End With

                    Next
                Next

            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
                Environment.ExitCode = 1
            End Try

        End If


    End Sub


End Module
