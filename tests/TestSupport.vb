Imports System.IO
Imports System.Reflection
Imports pelnodexModCommon.modCommon
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Seeds the database that .ci/run sets up, over the program's own connection, and drives the
''' program as its users do.
''' </summary>
Module TestSupport
    Sub Exec(ParamArray sqls() As String)
        If myCon Is Nothing Then Assert.True(DbConLoad(False))
        For Each statement In sqls
            My_EXECUTE(myCon, statement)
        Next
    End Sub

    Function Rows(sql As String) As DataTable
        Exec()
        Return My_SELECT(myCon, sql)
    End Function

    Sub SetDoctors(ParamArray saupAndKwamok() As String)
        Exec("DELETE FROM doctor")
        For Each doctor In saupAndKwamok
            Exec($"INSERT INTO doctor VALUES ('{doctor.Split(":")(0)}', '{doctor.Split(":")(1)}')")
        Next
    End Sub

    ''' <summary>Opens the window as Main does.</summary>
    Function OpenWindow() As frmHistoryConv
        Dim frm As New frmHistoryConv
        frm.chkAll.Checked = True
        Assert.True(DbConLoad(True))
        frm.Show()
        Return frm
    End Function

    ''' <summary>Runs action, closing each message box that it opens; returns their texts.</summary>
    Function Messages(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 20}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                           texts.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                           box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>Starts velvoTor.exe; with port, a copy of it whose settings name that port.</summary>
    Function RunProgram(args As String, Optional port As String = Nothing) As Process
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        If port IsNot Nothing Then
            Dim copy = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "velvoTor-port" & port)).FullName
            For Each file In Directory.GetFiles(folder, "*.dll").Append(Path.Combine(folder, "velvoTor.exe"))
                IO.File.Copy(file, Path.Combine(copy, Path.GetFileName(file)), True)
            Next
            Dim settings = IO.File.ReadAllText(Path.Combine(folder, "velvoTor.exe.config"))
            IO.File.WriteAllText(Path.Combine(copy, "velvoTor.exe.config"), settings.Replace("""3306""", $"""{port}"""))
            folder = copy
        End If
        Return Process.Start(New ProcessStartInfo("mono", "velvoTor.exe " & args) With {.WorkingDirectory = folder, .UseShellExecute = False})
    End Function
End Module

''' <summary>A business with a new visit database holding the given month tables (jr202401, ...).</summary>
Class Business
    Public ReadOnly Db As String
    ReadOnly Code As String
    ReadOnly Hanbang As Boolean

    Sub New(code As String, hanbang As Boolean, ParamArray tables() As String)
        Me.Code = code
        Me.Hanbang = hanbang
        Exec($"REPLACE INTO ksetup VALUES ('{code}', '{If(hanbang, "Y", "")}')")
        Db = If(hanbang, WSREC.MisDir, WSREC.JinryoDir) & code
        Exec($"DROP DATABASE IF EXISTS {Db}", $"CREATE DATABASE {Db}")
        For Each table In tables
            Exec($"CREATE TABLE {Db}.{table} LIKE {If(hanbang, "h", "")}jinryo.{Left(table, 2)}")
        Next
        For Each made As DataRow In Rows("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME REGEXP '^h?history[0-9]'").Rows
            Exec($"DROP TABLE {made(0)}")
        Next
        Assert.True(DbConLoad(False))
    End Sub

    ''' <summary>Adds a visit (a jr row, yuhyung 11 and jinchal 1) to the month table of ymd.</summary>
    Sub AddVisit(auto As Integer, weibgu As String, chart As String, ymd As String, Optional dc As String = "", Optional pulv As String = "")
        Exec($"INSERT INTO {Db}.jr{Left(ymd, 6)} (jr_auto, jr_saup, jr_weibgu, jr_chart, jr_yuhyung, jr_jinchal, jr_ymd, jr_chojae, jr_dd, jr_dc, jr_pulv)
               VALUES ({auto}, '{Code}', '{weibgu}', '{chart}', '11', '1', '{ymd}', '1', '1', '{dc}', '{pulv}')")
    End Sub

    ''' <summary>Adds a prescription line (a jy row) to the visit jr_auto = jrAuto.</summary>
    Sub AddPrescription(jrAuto As Integer, weibgu As String, chart As String, ymd As String, dup As Integer, ysCode As String, Optional notpulv As String = "")
        Exec($"INSERT INTO {Db}.jy{Left(ymd, 6)} (jy_jrauto, jy_saup, jy_weibgu, jy_chart, jy_yuhyung, jy_jinchal, jy_ymd, jy_dup, jy_yscode, jy_notpulv)
               VALUES ({jrAuto}, '{Code}', '{weibgu}', '{chart}', '11', '1', '{ymd}', {dup}, '{ysCode}', '{notpulv}')")
    End Sub

    ''' <summary>The history rows of a chart, by date and dd_dup; none where its table is not made.</summary>
    Function History(chart As String) As DataRow()
        Dim table = HistoryTableNameSeek(chart, Hanbang)
        If Not TableExists(WSREC.DBDir, table) Then Return {}
        Return Rows($"SELECT * FROM {table} WHERE dd_saup = '{Code}' AND dd_chart = '{chart}' ORDER BY dd_ymd, dd_dup").Select()
    End Function
End Class
