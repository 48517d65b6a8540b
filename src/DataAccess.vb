' Wraps SQL Server access for the Monitor application. Each query helper builds a fresh connection
' string from the SQLServer and SQLDatabase fields and opens a short-lived connection. Before
' running, it passes the SQL through MultiStationAlter, which redirects station-specific tables
' according to the Multistation field. Errors inside the query helpers are swallowed, and callers
' learn of failure only from a False or empty result. Higher-level helpers such as
' SetMonitorSetting, the list functions and DoesTableExist are built on Open, GetRecordset and
' ExecuteSQL.
Imports System.Data.SqlClient
Imports System.Reflection
Imports AppHost

Public Class DataAccess

    ''' <summary>
    ''' Station number used by MultiStationAlter; only values above 1 cause table names to be
    ''' rewritten.
    ''' </summary>
    Public Multistation As Integer
    Public ConnectionString As String
    Public ConnectionString2 As String
    ''' <summary>
    ''' Collects server info messages raised during ExecuteSQL; it grows across calls because
    ''' nothing here clears it.
    ''' </summary>
    Public InfoMessage As New List(Of String)
    ''' <summary>
    ''' Server and database are read once, when the object is created, falling back to the given
    ''' defaults when no setting exists.
    ''' </summary>
    Public SQLDatabase As String = CStr(AppHelpers.ReadSetting("Settings", "SQLDatabase", "lorrerio_standard"))
    Public SQLServer As String = CStr(AppHelpers.ReadSetting("Settings", "SQLServer", "localhost\p1sqlexpress"))

    Public Sub SetMonitorSetting(ByVal Setting As String, ByVal Value As String, ByVal MultiStation As Integer)
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo PROC_ERR
        End If

        ' A station of 0 is stored as station 1.
        If MultiStation = 0 Then MultiStation = 1

        Using rs As New DataTable
            ' MonitorSettings is not in MultiStationAlter's table list, so the station is selected
            ' by the MultiStation column rather than by a renamed table.
            If Open("SELECT * FROM [MonitorSettings] WHERE [Key] Like '" & FormatSQL(Setting) & "' AND [MultiStation] = " & MultiStation, rs) Then
                If rs.Rows.Count > 0 Then
                    Dim rows As DataRow = rs.Rows(0)
                    ' Only the first matching row is updated, located by its ID; with no match a
                    ' new row is inserted instead.
                    ExecuteSQL("UPDATE [MonitorSettings] SET [KeyValue] = N'" & FormatSQL(Value) & "' WHERE [ID] LIKE '" & rows("ID") & "'")
                Else
                    ExecuteSQL("INSERT INTO [MonitorSettings] ([Key],[KeyValue],[MultiStation]) VALUES (N'" & FormatSQL(Setting) & "',N'" & FormatSQL(Value) & "'," & MultiStation & ")")
                End If
            End If
        End Using

PROC_ERR:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Sub

    ' ------------------------------------------------------------------------------------------
    ' Name: GetRecordset
    ' 
    ' Purpose: Fills a DataSet with the results of a query
    '
    ' Arguments: SQL [string] = SQL Query to be executed
    '            RecordSet [DataSet]  = DataSet to be filled with the results
    '
    ' Return Type: True if success
    '
    Public Function GetRecordset(ByVal SQL As String, ByRef RecordSet As DataSet, Optional Server As Boolean = False)
        ' Any exception jumps to PROC_EXIT, leaving the return value unset, so callers see a
        ' non-True result.
        On Error GoTo PROC_ERR

        SQL = MultiStationAlter(SQL)
        ' When Server is True the catalog is left empty, so the connection opens in the login's
        ' default database instead of SQLDatabase.
        ConnectionString = "Application Name=Monitor;Initial Catalog=" & If(Server, "", SQLDatabase) & ";Data Source=" & SQLServer & ";User Id=LORRERIO_APPS;Password=DB_PASSWORD_PLACEHOLDER;"

        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(SQL, cn)
                Using da As New SqlDataAdapter
                    cn.Open()
                    da.SelectCommand = cmd
                    da.Fill(RecordSet)
                    ' Set only after Fill completes, so True means the whole query ran.
                    GetRecordset = True
                End Using
            End Using
        End Using

PROC_EXIT:
        Exit Function

PROC_ERR:
        Resume PROC_EXIT
    End Function

    Public Function ListDatabases() As List(Of String)
        ListDatabases = New List(Of String)

        Using rs As New DataTable
            ' Returns only databases whose names begin with Playout.
            Dim sSQL As String = "select * from sys.databases WHERE [Name] Like 'Playout%'"

            If Open(sSQL, rs) Then
                For Each row As DataRow In rs.Rows
                    ListDatabases.Add(row("name"))
                Next
            End If
        End Using
    End Function

    Public Function ListMultiStations(ByVal Licensed As Boolean, ByVal Training As Boolean) As Dictionary(Of Integer, String)
        ListMultiStations = New Dictionary(Of Integer, String)

        Using rs As New DataTable
            ' The filters are additive, and a False argument drops that filter entirely rather
            ' than matching 0.
            Dim sSQL As String = "select * from [Multistation] WHERE 1 = 1 " & If(Licensed = True, "AND [Licensed] = 1 ", "") & If(Training = True, "AND [Training] = 1 ", "")

            If Open(sSQL, rs) Then
                For Each row As DataRow In rs.Rows
                    ' A repeated ID would make Dictionary.Add throw, and this method has no error
                    ' handler.
                    ListMultiStations.Add(row("ID"), row("StationName"))
                Next
            End If
        End Using
    End Function

    ''' <summary>
    ''' Same flow as GetRecordset, but it fills a single DataTable; it returns True only when Fill
    ''' succeeds.
    ''' </summary>
    Public Function Open(ByVal SQL As String, ByRef RecordSet As DataTable, Optional Server As Boolean = False) As Boolean
        On Error GoTo PROC_ERR

        SQL = MultiStationAlter(SQL)
        ConnectionString = "Application Name=Monitor;Initial Catalog=" & If(Server, "", SQLDatabase) & ";Data Source=" & SQLServer & ";User Id=LORRERIO_APPS;Password=DB_PASSWORD_PLACEHOLDER;"

        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(SQL, cn)
                Using da As New SqlDataAdapter
                    cn.Open()
                    da.SelectCommand = cmd
                    da.Fill(RecordSet)
                    cn.Close()
                    Open = True
                End Using
            End Using
        End Using

PROC_EXIT:
        Exit Function

PROC_ERR:
        Resume PROC_EXIT
    End Function

    Public Function ExecuteSQL(ByVal SQL As String, Optional ByRef RowsAffected As Integer = 0)
        On Error GoTo PROC_ERR

        ConnectionString = "Application Name=Monitor;Initial Catalog=" & SQLDatabase & ";Data Source=" & SQLServer & ";User Id=LORRERIO_APPS;Password=DB_PASSWORD_PLACEHOLDER;"
        SQL = MultiStationAlter(SQL)

        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(SQL, cn)
                ' The handler is attached before Open so that messages produced while the
                ' statement runs reach Connection_InfoMessage.
                AddHandler cn.InfoMessage, New SqlInfoMessageEventHandler(AddressOf Connection_InfoMessage)
                cn.Open()

                cmd.CommandType = CommandType.Text
                ' RowsAffected is written back to the caller's variable through ByRef.
                RowsAffected = cmd.ExecuteNonQuery
                ExecuteSQL = True
            End Using
        End Using

PROC_EXIT:
        Exit Function

PROC_ERR:
        Resume PROC_EXIT
    End Function

    Private Sub Connection_InfoMessage(ByVal sender As Object, ByVal e As SqlInfoMessageEventArgs)
        Dim oneErr As SqlError
        For Each oneErr In e.Errors
            ' Only messages with error number 50000 are kept, and all others are ignored.
            If oneErr.Number = 50000 Then
                InfoMessage.Add(oneErr.Message)
            End If
        Next
    End Sub

    Public Function FormatSQL(ByVal SQL As String) As String
        ' Doubles single quotes for embedding in a quoted literal; for example it's becomes it''s.
        FormatSQL = Replace(SQL, "'", "''")
    End Function

    Public Function GetValue(ByVal SQL As String) As Object
        On Error GoTo PROC_ERR

        ' Returns an empty string when the query yields no rows or fails.
        GetValue = ""
        SQL = MultiStationAlter(SQL)
        ConnectionString = "Application Name=Monitor;Initial Catalog=" & SQLDatabase & ";Data Source=" & SQLServer & ";User Id=LORRERIO_APPS;Password=DB_PASSWORD_PLACEHOLDER;"

        Using cn As New SqlConnection(ConnectionString)
            Using cmd As New SqlCommand(SQL, cn)
                cn.Open()

                Dim objReader As SqlDataReader
                Dim retVal = ""

                objReader = cmd.ExecuteReader
                Do While objReader.Read()
                    ' Each row overwrites retVal, so the result is the first column of the last
                    ' row read, as text.
                    retVal = objReader.Item(0).ToString
                Loop

                GetValue = retVal
            End Using
        End Using

PROC_EXIT:
        Exit Function

PROC_ERR:
        Resume PROC_EXIT
    End Function

    Public Function DoesTableExist(ByVal TableName As String) As Boolean
        If Not AppHelpers.IsDebugMode() Then
            On Error GoTo PROC_ERR
        End If

        ' Starts as True, so a failed sp_tables call still reports that the table exists; only an
        ' empty result gives False.
        DoesTableExist = True

        Using rs As New DataSet
            If GetRecordset("EXEC sp_tables @table_name = '" & FormatSQL(TableName) & "'", rs) Then
                If rs.Tables(0).Rows.Count <= 0 Then DoesTableExist = False
            End If
        End Using

PROC_ERR:
        AppHelpers.LogError(MethodBase.GetCurrentMethod().DeclaringType.Name & " (" & MethodBase.GetCurrentMethod().Name & ")", False, "", False)
    End Function

    Public Function MultiStationAlter(Query As String) As String
        Dim tableList As New List(Of String)

        tableList.Add("Images")
        tableList.Add("Log")
        tableList.Add("MonitorMeta")
        tableList.Add("Playlists")
        tableList.Add("Reconcile")
        tableList.Add("Settings")
        tableList.Add("Social")
        tableList.Add("Bookmark")
        tableList.Add("Category")
        tableList.Add("Alt Category")

        ' Example: with Multistation = 3, [Log] becomes [Log_S3] and TABLE_NAME = N'Log' becomes
        ' TABLE_NAME = N'Log_S3', with names matched case-insensitively.
        If Multistation > 1 Then
            For Each table In tableList
                Query = Replace(Query, "[" & table & "]", "[" & table & "_S" & Multistation & "]", 1, -1, CompareMethod.Text)
                Query = Replace(Query, "TABLE_NAME = N'" & table & "'", "TABLE_NAME = N'" & table & "_S" & Multistation & "'", 1, -1, CompareMethod.Text)
            Next
        End If

        ' These rewrites run for every station and prefix quoted literals after like, commas and
        ' equals signs with N, so they are sent as Unicode.
        Query = CStr(AppHelpers.ReplaceText(Query, "like '", "like N'", True))
        Query = CStr(AppHelpers.ReplaceText(Query, ",'", ",N'", True))
        Query = CStr(AppHelpers.ReplaceText(Query, ", '", ",N '", True))
        Query = CStr(AppHelpers.ReplaceText(Query, "='", "=N'", True))
        Query = CStr(AppHelpers.ReplaceText(Query, "= '", "= N'", True))

        Return Query
    End Function

End Class
