Imports System.Configuration
Imports System.Globalization
Imports MySql.Data.MySqlClient

Namespace pelnodexModCommon
    Public Enum HangulType
        NONE
    End Enum

    ''' <summary>The databases named in the settings file.</summary>
    Public Structure WorkspaceRecord
        ''' <summary>The main database: doctor, ksetup, the history templates and tables, sk and hsk.</summary>
        Public DBDir As String
        ''' <summary>Followed by a business code, the database of that business's visits.</summary>
        Public JinryoDir As String
        ''' <summary>The same for a hanbang business.</summary>
        Public MisDir As String
    End Structure

    Public Structure SetupRecord
        ''' <summary>"Y" when the business is hanbang.</summary>
        Public kSetup11 As String
    End Structure

    Public Module modCommon
        Public myCon As MySqlConnection
        Public WSREC As WorkspaceRecord
        Public USERNAME As String = Environment.UserName
        Private ReadOnly setups As New Dictionary(Of Integer, String)

        ''' <summary>
        ''' Reads the connection and the database names from the program's settings file, opens
        ''' myCon and loads every business's setup. False when that fails; showError also says why.
        ''' </summary>
        Public Function DbConLoad(showError As Boolean) As Boolean
            Try
                Dim settings = ConfigurationManager.AppSettings
                WSREC.DBDir = settings("DBDir")
                WSREC.JinryoDir = settings("JinryoDir")
                WSREC.MisDir = settings("MisDir")
                Dim builder As New MySqlConnectionStringBuilder With {
                    .Server = settings("Server"), .Port = CUInt(settings("Port")),
                    .UserID = settings("User"), .Password = settings("Password")}
                myCon = New MySqlConnection(builder.ConnectionString)
                myCon.Open()
                setups.Clear()
                For Each row As DataRow In My_SELECT(myCon, "SELECT ks_saup, ks_setup11 FROM ksetup").Rows
                    setups(CInt(Val(row("ks_saup")))) = row("ks_setup11") & ""
                Next
                Return True
            Catch ex As Exception
                If showError Then Msg("데이터베이스에 연결하지 못했습니다." & vbCrLf & ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>The setup of business n; a business with no setup row is not hanbang.</summary>
        Public Function WKSREC(n As Integer) As SetupRecord
            Dim setup11 As String = ""
            setups.TryGetValue(n, setup11)
            Return New SetupRecord With {.kSetup11 = setup11}
        End Function

        Public Function My_SELECT(con As MySqlConnection, sql As String, Optional database As String = "") As DataTable
            con.ChangeDatabase(If(database = "", WSREC.DBDir, database))
            Dim table As New DataTable
            Using adapter As New MySqlDataAdapter(sql, con)
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Public Sub My_EXECUTE(con As MySqlConnection, sql As String, Optional database As String = "")
            con.ChangeDatabase(If(database = "", WSREC.DBDir, database))
            Using command As New MySqlCommand(sql, con)
                command.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Whether database holds table. With create, a missing month table (jc202401) is first
        ''' made like its template, the same name without the yyyyMM, in the database jinTable.
        ''' </summary>
        Public Function TableExist(con As MySqlConnection, jinTable As String, database As String, table As String,
                                   Optional create As Boolean = False) As Boolean
            Using command As New MySqlCommand("SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = @database AND TABLE_NAME = @table", con)
                command.Parameters.AddWithValue("@database", database)
                command.Parameters.AddWithValue("@table", table)
                If CLng(command.ExecuteScalar()) > 0 Then Return True
            End Using
            If Not create Then Return False
            My_EXECUTE(con, $"CREATE TABLE {Quote(database)}.{Quote(table)} LIKE {Quote(jinTable)}.{Quote(Left(table, table.Length - 6))}")
            Return True
        End Function

        Public Function TableExists(database As String, table As String) As Boolean
            Return TableExist(myCon, "", database, table)
        End Function

        ''' <summary>Creates table like template, both in database, unless it is there already.</summary>
        Public Sub TableCreate(con As MySqlConnection, template As String, database As String, table As String)
            My_EXECUTE(con, $"CREATE TABLE IF NOT EXISTS {Quote(table)} LIKE {Quote(template)}", database)
        End Sub

        ''' <summary>
        ''' The history table of a chart: ten thousand neighbouring chart numbers share one, so
        ''' 00012345 goes to history0001 (hhistory0001 for hanbang).
        ''' </summary>
        Public Function HistoryTableNameSeek(chart As String, hanbang As Boolean) As String
            Return If(hanbang, "hhistory", "history") & Format(Val(chart) \ 10000, "0000")
        End Function

        Public Function getDate(yyyyMMdd As String, fallback As Date) As Date
            Dim value As Date
            If Date.TryParseExact(yyyyMMdd, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, value) Then Return value
            Return fallback
        End Function

        Public Function GetStr(text As String, type As HangulType) As String
            Return text
        End Function

        Public Sub Msg(text As String)
            MessageBox.Show(text, Application.ProductName)
        End Sub

        Private Function Quote(name As String) As String
            Return "`" & name.Replace("`", "``") & "`"
        End Function
    End Module
End Namespace
