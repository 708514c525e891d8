' Wraps database access over OLE DB, SQL Server and SQLite in one class, and picks the
' provider-specific connection, command and adapter types from the dbType setting. Connection
' settings live in Shared fields, so every instance reads whatever the last constructor or
' property setter stored. The nested Message class uses those settings to build a fresh instance
' for most of its calls. Each instance caches one connection and one data reader: CreateConnection
' builds the connection on first use and returns it afterwards, and CreateReader closes any
' earlier reader before opening another. The create paths run a SQL script and then add and fill
' the DeviceClass column of the components table, while UpgradeDatabase rebuilds a SQLite table
' from rows held in memory after backing up the file. Most failures are caught and become 0,
' Nothing or False instead of exceptions.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Globalization
Imports System.Security.AccessControl
Imports System.Windows.Forms
Imports System.Data
Imports cwLanguage
Imports cwOPTDEF

Public Class clsDatabase
    Implements IDisposable

    ''' <summary>
    ''' Sql and SQLServer are the same value, 1, so either name selects the SQL Server branch in
    ''' every Select Case below.
    ''' </summary>
    Public Enum DatabaseTypeEnum
        OleDb = 0
        Sql = 1
        SQLServer = Sql
        Sqlite = 2
    End Enum

    Public Shared Locale As CultureInfo = New CultureInfo("EN-gb")

    Public ReadOnly Property Helper As DatabaseHelperFunctions.DatabaseHelper
        Get
            Return mDBHelper
        End Get
    End Property

#Region "Private Members"
    ''' <summary>
    ''' Shared so that ToDatabaseHandler, itself Shared, can reach them; only one progress dialog
    ''' can be tracked at a time, and maxValue holds the row count it reports against.
    ''' </summary>
    Private Shared mProgressDlg As frmProgress
    Private Shared maxValue As Integer

    ''' <summary>
    ''' Built as a field initializer with this instance passed in, so Helper is available as soon as
    ''' the constructor body runs.
    ''' </summary>
    Private mDBHelper As DatabaseHelperFunctions.DatabaseHelper = New DatabaseHelperFunctions.DatabaseHelper(Me)
    Private mDBCon As DbConnection

    Private mConnectionString As String

    ''' <summary>
    ''' mDbType and the credential and name fields below are Shared: setting them through any
    ''' instance changes them for all instances, including ones already created.
    ''' </summary>
    Private Shared mDbType As DatabaseTypeEnum

    Private mDataReader As DbDataReader
    Const DBNullExceptionCode As Integer = 28649262    'To save having to translate to another language.
    Const CompTblColCountVer15 As Integer = 15   'Used to test if COMPONENTS table has been upgraded to version 15.

    Private Shared mUserId As String
    Private Shared mPassword As String
    Private Shared mIntegratedSecurity As Boolean

    Private Shared mDatabaseName As String
    Private Shared mSQLServerName As String
#End Region

#Region "Properties"
    Public Property dbType As DatabaseTypeEnum
        Get
            Return mDbType
        End Get
        Set(value As DatabaseTypeEnum)
            mDbType = value
        End Set
    End Property

    Public Property UserId As String
        Get
            Return mUserId
        End Get
        Set(value As String)
            mUserId = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return mPassword
        End Get
        Set(value As String)
            mPassword = value
        End Set
    End Property

    Public Property IntegratedSecurity As Boolean
        Get
            Return mIntegratedSecurity
        End Get
        Set(value As Boolean)
            mIntegratedSecurity = value
        End Set
    End Property

    Public Property DatabaseName As String
        Get
            Return mDatabaseName
        End Get
        Set(value As String)
            mDatabaseName = value
        End Set
    End Property

    Public Property SQLServerName As String
        Get
            Return mSQLServerName
        End Get
        Set(value As String)
            mSQLServerName = value
        End Set
    End Property
#End Region

#Region "Content Methods"
    ''' <summary>
    ''' ConnectionState.Closed is zero, so any other state counts as True and the connection is
    ''' closed; the connection object stays cached for reuse by CreateConnection.
    ''' </summary>
    Public Sub Close()
        If Not mDataReader Is Nothing Then mDataReader.Close()
        If Not mDBCon Is Nothing Then
            If mDBCon.State Then mDBCon.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stores the settings into the Shared fields, then, for an existing SQLite file, grants the
    ''' local Users group full control; any failure there is ignored, so that step never makes
    ''' construction throw.
    ''' </summary>
    Public Sub New(dbType As DatabaseTypeEnum, DatabaseName As String, Optional SQLServerName As String = "", Optional UserId As String = "", Optional Password As String = "", Optional IntegratedSecurity As Boolean = True)
        Me.dbType = dbType
        Me.DatabaseName = DatabaseName
        Me.SQLServerName = SQLServerName
        Me.UserId = UserId
        Me.Password = Password
        Me.IntegratedSecurity = IntegratedSecurity

        If dbType = DatabaseTypeEnum.Sqlite Then
            Try
                If File.Exists(Me.DatabaseName) Then
                    AddFileSecurity(Me.DatabaseName, "Users", FileSystemRights.FullControl, AccessControlType.Allow)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

#Region "Database Upgrade Related..."
    ''' <summary>
    ''' Only reads of this property see an explicitly set string; an unset or empty value yields a
    ''' string rebuilt from the current settings on each read. CreateConnection does not consult
    ''' this property.
    ''' </summary>
    Public Overloads Property ConnectionString As String
        Get
            If mConnectionString <> "" Then
                Return mConnectionString
            Else
                Return CreateConnectionString()
            End If
        End Get
        Set(value As String)
            mConnectionString = value
        End Set
    End Property

    'Handles the item committed events and updates the progress dialog
    Private Shared Sub ToDatabaseHandler(sender As Object, index As Integer)
        If Not mProgressDlg Is Nothing Then
            ' index arrives zero-based, so the first committed item shows as 1 of maxValue;
            ' DoEvents lets the dialog repaint while the commit loop holds the UI thread.
            mProgressDlg.ShowProgress(index + 1, maxValue)
            System.Windows.Forms.Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a SQLite table in place: all rows are loaded into dbCls, the file is copied to a
    ''' .OLD backup, the table is dropped and recreated with only an ID column, and dbCls writes the
    ''' rows back. Non-SQLite databases and empty tables return 0 without changes.
    ''' </summary>
    Public Shared Function UpgradeDatabase(db As clsDatabase, dbCls As DatabaseBaseCollection, showProgress As Boolean) As Integer
        If db.dbType <> DatabaseTypeEnum.Sqlite Then Return 0
        ' From here the rows live in dbCls; after the DROP below, the .OLD copy is the only other
        ' place they exist until ToDatabase finishes.
        dbCls.FromDatabase(db, "SELECT * FROM " & dbCls.TableName)
        maxValue = dbCls.Count
        If maxValue = 0 Then Exit Function
        If showProgress Then
            mProgressDlg = New frmProgress
            mProgressDlg.Height = 80
            mProgressDlg.Show()
            mProgressDlg.ShowFeedback("Upgrading database, please wait...", 0)

            ' The handler is attached only when a dialog exists, so without progress the commits
            ' run with no feedback.
            AddHandler dbCls.ItemCommitedToDatabase, AddressOf ToDatabaseHandler
        End If

        Try
            Try
                ' An existing .OLD backup is replaced. If the copy fails the table is left as it
                ' is. The path comes from the shared database name, which is the one last
                ' set on any instance.
                File.Copy(mDatabaseName, mDatabaseName & ".OLD", True)
            Catch ex As Exception
                If showProgress Then
                    Try
                        mProgressDlg.Close()
                    Catch
                    End Try
                End If
                ' Returning before the DROP keeps the table untouched when no backup could be
                ' made.
                Return 0
            End Try
            ' ExecuteNonQuery catches its own errors, so a failed DROP or CREATE does not stop
            ' ToDatabase from running afterwards.
            db.ExecuteNonQuery("DROP TABLE " & dbCls.TableName, "")
            db.ExecuteNonQuery("CREATE TABLE " & dbCls.TableName & "([ID] INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL)", "")
        Catch ex As Exception
        End Try

        dbCls.ToDatabase(db)
        If showProgress Then
            Try
                mProgressDlg.Close()
            Catch ex As Exception
            End Try
        End If
    End Function
    ''' <summary>
    ''' Copies every row of dbCls's table from srcDb into destDb and returns what ToDatabase
    ''' returns. Because the settings are Shared, both instances see the same dbType and names; only
    ''' the connection each has already cached is its own.
    ''' </summary>
    Public Shared Function ConvertDatabase(srcDb As clsDatabase, destDb As clsDatabase, dbCls As DatabaseBaseCollection, showProgress As Boolean) As Integer
        dbCls.FromDatabase(srcDb, "SELECT * FROM " & dbCls.TableName)
        ' There is no empty check here, so the dialog opens even when the source table has zero
        ' rows.
        maxValue = dbCls.Count
        If showProgress Then
            mProgressDlg = New frmProgress
            mProgressDlg.Height = 80
            mProgressDlg.Show()
            mProgressDlg.ShowFeedback("Converting database, please wait...", 0)

            AddHandler dbCls.ItemCommitedToDatabase, AddressOf ToDatabaseHandler
        End If

        Dim rv As Integer = dbCls.ToDatabase(destDb)
        If showProgress Then
            ' The dialog is disposed and the shared reference cleared so a later run starts with a
            ' new one.
            mProgressDlg.Dispose()
            mProgressDlg = Nothing
        End If
        Return rv
    End Function
#End Region

    ''' <summary>
    ''' With useInitialCatalog False no database is named, so the connection opens against the
    ''' server's default database; CreateSQLDatabase needs this before its target exists.
    ''' </summary>
    Private Function CreateConnectionStringSQL(Optional useInitialCatalog As Boolean = True) As String
        Dim sqlSB As SqlConnectionStringBuilder = New SqlConnectionStringBuilder()
        If useInitialCatalog Then sqlSB.InitialCatalog = DatabaseName
        sqlSB.IntegratedSecurity = IntegratedSecurity
        sqlSB.DataSource = SQLServerName
        sqlSB.UserID = UserId
        sqlSB.Password = Password

        Return sqlSB.ConnectionString
    End Function
    ''' <summary>
    ''' Builds a string for the fixed OLE DB provider, with DatabaseName as the file path and UserId
    ''' as the user.
    ''' </summary>
    Private Function CreateConnectionStringOLE() As String
        Dim oLE As OleDbConnectionStringBuilder = New OleDbConnectionStringBuilder()
        oLE("Provider") = "Microsoft.Jet.OLEDB.4.0"
        oLE("Data Source") = DatabaseName
        oLE("User Id") = UserId

        Return oLE.ConnectionString
    End Function

    ''' <summary>
    ''' File-based types count as existing when the file is present; SQL Server counts as existing
    ''' only if a connection opens. If this instance already cached a connection, that one is
    ''' tested. Any exception yields False.
    ''' </summary>
    Public Function Exists() As Boolean
        Try
            Select Case dbType
                Case DatabaseTypeEnum.OleDb, DatabaseTypeEnum.Sqlite
                    Return File.Exists(DatabaseName)
                Case DatabaseTypeEnum.Sql
                    Return CheckDatabaseConnectionAsBoolean()
                Case Else

            End Select
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Reads the file's ACL, appends an allow or deny rule for the account and writes the ACL back.
    ''' Every error, such as a missing file, is caught and ignored, so callers cannot tell whether
    ''' the rule was added.
    ''' </summary>
    Public Sub AddFileSecurity(ByVal fileName As String, ByVal account As String,
        ByVal rights As System.Security.AccessControl.FileSystemRights,
        ByVal controlType As System.Security.AccessControl.AccessControlType)

        Try
            ' Get a FileSecurity object that represents the
            ' current security settings.
            Dim fSecurity As System.Security.AccessControl.FileSecurity
            fSecurity = File.GetAccessControl(fileName)
            ' Add the FileSystemAccessRule to the security settings. 
            Dim accessRule = New System.Security.AccessControl.FileSystemAccessRule(account, rights, controlType)
            fSecurity.AddAccessRule(accessRule)

            ' Set the new access settings.
            File.SetAccessControl(fileName, fSecurity)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes the rule that matches account, rights and type from the file's ACL; like
    ''' AddFileSecurity it ignores every error.
    ''' </summary>
    Public Sub RemoveFileSecurity(ByVal fileName As String, ByVal account As String, ByVal rights As System.Security.AccessControl.FileSystemRights, ByVal controlType As System.Security.AccessControl.AccessControlType)
        Try
            ' Get a FileSecurity object that represents the  current security settings.
            Dim fSecurity As System.Security.AccessControl.FileSecurity
            fSecurity = File.GetAccessControl(fileName)
            ' Remove the FileSystemAccessRule from the security settings. 
            fSecurity.RemoveAccessRule(New System.Security.AccessControl.FileSystemAccessRule(account, rights, controlType))
            ' Set the new access settings.
            File.SetAccessControl(fileName, fSecurity)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The data source and Version 3 are always set; the extra New entry is added only when the
    ''' file does not exist yet.
    ''' </summary>
    Private Function CreateConnectionStringSQLite() As String
        Dim liteSB As SQLiteConnectionStringBuilder = New SQLiteConnectionStringBuilder()
        liteSB.DataSource = DatabaseName
        liteSB.Version = 3

        If Not File.Exists(DatabaseName) Then liteSB.Add("New", "True")

        ' A bare file name has an empty directory part, for which Directory.Exists is False and
        ' CreateDirectory throws; the Catch absorbs that and any other failure, and a missing
        ' folder is then reported when the connection opens.
        If Not Directory.Exists(Path.GetDirectoryName(DatabaseName)) Then
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(DatabaseName))
            Catch ex As Exception
            End Try
        End If

        Return liteSB.ConnectionString
    End Function
    ''' <summary>
    ''' Picks the builder for the current dbType; useInitialCatalog affects only the SQL Server
    ''' string.
    ''' </summary>
    Private Function CreateConnectionString(Optional useInitialCatalog As Boolean = True) As String
        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                Return CreateConnectionStringOLE()
            Case DatabaseTypeEnum.Sql
                Return CreateConnectionStringSQL(useInitialCatalog)
            Case DatabaseTypeEnum.Sqlite
                Return CreateConnectionStringSQLite()
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Runs Sql on the cached connection, opened if needed, and keeps the reader so that the next
    ''' CreateReader, ClearReader or Dispose can close it. Connection failures propagate; an
    ''' execution failure returns Nothing because ClearReader has already cleared the field.
    ''' </summary>
    Public Function CreateReader(Sql As String) As DbDataReader
        ClearReader()
        Dim cmd As DbCommand = CreateCommand(Sql, CreateConnection("", True), Nothing)
        Try
            mDataReader = cmd.ExecuteReader
        Catch ex As Exception
        End Try

        Return mDataReader
    End Function
    ''' <summary>
    ''' Close errors are ignored and the field is cleared in every case, so a reader is never reused
    ''' after this call.
    ''' </summary>
    Private Sub ClearReader()
        Try
            If Not mDataReader Is Nothing Then
                If Not mDataReader.IsClosed Then mDataReader.Close()
            End If
        Catch ex As Exception
        End Try
        mDataReader = Nothing
    End Sub

    ''' <summary>
    ''' Selects only the named column and reads its .NET type from the reader's schema table, whose
    ''' rows carry ColumnName and DataType. Returns Nothing when the query fails or no schema row
    ''' matches.
    ''' </summary>
    Public Function GetFieldType(FieldName As String, TableName As String, Optional ConnectionString As String = "") As System.Type
        Dim sdr As DbDataReader = CreateReader("SELECT " & FieldName & " FROM " & TableName)

        If sdr IsNot Nothing Then
            Dim dt As DataTable = sdr.GetSchemaTable()
            ' The reader is closed right after the schema is read so it does not stay open on the
            ' cached connection.
            sdr.Close()
            If dt IsNot Nothing Then
                Try
                    For Each dr As DataRow In dt.Rows
                        If dr("ColumnName") = FieldName Then
                            Return dr("DataType")
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Opens a supplied connection if it is not open yet, then wraps text, connection and
    ''' transaction in the command class for dbType. The connection has to belong to that same
    ''' provider.
    ''' </summary>
    Public Function CreateCommand(Optional cmdText As String = "", Optional connection As DbConnection = Nothing, Optional transaction As DbTransaction = Nothing) As DbCommand
        If connection IsNot Nothing Then
            If connection.State <> ConnectionState.Open Then connection.Open()
        End If

        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                Dim cmd As OleDbCommand = New OleDbCommand(cmdText, connection, transaction)
                Return cmd
            Case DatabaseTypeEnum.Sql
                Dim cmd As SqlCommand = New SqlCommand(cmdText, connection, transaction)
                Return cmd
            Case DatabaseTypeEnum.Sqlite
                Dim cmd As SQLiteCommand = New SQLiteCommand(cmdText, connection, transaction)
                Return cmd
            Case Else

        End Select

        Return Nothing
    End Function
    ''' <summary>
    ''' Each Field writes itself to TableName over the given connection, in the order the collection
    ''' enumerates them.
    ''' </summary>
    Public Shared Sub AddDatabaseFields(db As DbConnection, fields As DatabaseHelperFunctions.Fields, TableName As String)
        For Each fld As DatabaseHelperFunctions.Field In fields
            fld.ToDatabase(db, TableName)
        Next
    End Sub

    ''' <summary>
    ''' Returns the affected-row count. Every error, including a failed open, is caught and returns
    ''' 0, which callers cannot tell apart from a statement that touched no rows. ConnectionString
    ''' matters only when no connection is cached yet.
    ''' </summary>
    Public Function ExecuteNonQuery(Sql As String, Optional ConnectionString As String = "") As Integer
        Try
            Dim cmd As DbCommand = CreateCommand(Sql, CreateConnection(ConnectionString, True), Nothing)
            Return cmd.ExecuteNonQuery
        Catch ex As Exception
        End Try

        Return 0
    End Function
    ''' <summary>
    ''' Returns the first column of the first row, Nothing on any error or an empty result, and
    ''' DBNull for a database NULL.
    ''' </summary>
    Public Function ExecuteScalar(Sql As String, Optional ConnectionString As String = "") As Object
        Try
            Dim cmd As DbCommand = CreateCommand(Sql, CreateConnection(ConnectionString, True), Nothing)
            Return cmd.ExecuteScalar
        Catch ex As Exception
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The first call creates the connection for dbType and caches it in mDBCon; every later call
    ''' returns that same object and ignores connectionString. With OpenConnection True it is opened
    ''' first; otherwise a new connection comes back closed.
    ''' </summary>
    Public Function CreateConnection(Optional connectionString As String = "", Optional OpenConnection As Boolean = False) As DbConnection
        If Not mDBCon Is Nothing Then
            ' Comparison binds before Not and Not before And, so this reads as (state is not Open)
            ' And OpenConnection.
            If Not mDBCon.State = ConnectionState.Open And OpenConnection Then mDBCon.Open()
            Return mDBCon
        End If
        Dim dbCon As DbConnection = Nothing

        If connectionString = "" Then connectionString = CreateConnectionString()
        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                dbCon = New OleDbConnection(connectionString)
            Case DatabaseTypeEnum.Sql
                dbCon = New SqlConnection(connectionString)
            Case DatabaseTypeEnum.Sqlite
                dbCon = New SQLiteConnection(connectionString)
        End Select
        If OpenConnection Then dbCon.Open()
        mDBCon = dbCon
        Return dbCon
    End Function

    ''' <summary>
    ''' The adapter builds its own connection from selectConnectionString, separate from the cached
    ''' one.
    ''' </summary>
    Public Function CreateDataAdapter(Optional selectCommandText As String = "", Optional selectConnectionString As String = "") As System.Data.Common.DbDataAdapter
        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                Dim da As OleDbDataAdapter = New OleDbDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case DatabaseTypeEnum.Sql
                Dim da As SqlDataAdapter = New SqlDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case DatabaseTypeEnum.Sqlite
                Dim da As SQLiteDataAdapter = New SQLiteDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case Else
        End Select

        Return Nothing
    End Function
    ''' <summary>
    ''' The adapter runs selectCommand on whatever connection that command already holds.
    ''' </summary>
    Public Function CreateDataAdapter(selectCommand As DbCommand) As System.Data.Common.DbDataAdapter
        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                Dim da As OleDbDataAdapter = New OleDbDataAdapter(selectCommand)
                Return da
            Case DatabaseTypeEnum.Sql
                Dim da As SqlDataAdapter = New SqlDataAdapter(selectCommand)
                Return da
            Case DatabaseTypeEnum.Sqlite
                Dim da As SQLiteDataAdapter = New SQLiteDataAdapter(selectCommand)
                Return da
            Case Else
        End Select

        Return Nothing
    End Function
    ''' <summary>
    ''' Uses the given connection, so the fill shares it with other commands on that connection;
    ''' AddDeviceClassColumnToComponentsTable relies on this.
    ''' </summary>
    Public Function CreateDataAdapter(Optional selectCommandText As String = "", Optional selectConnectionString As DbConnection = Nothing) As System.Data.Common.DbDataAdapter
        Select Case dbType
            Case DatabaseTypeEnum.OleDb
                Dim da As OleDbDataAdapter = New OleDbDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case DatabaseTypeEnum.Sql
                Dim da As SqlDataAdapter = New SqlDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case DatabaseTypeEnum.Sqlite
                Dim da As SQLiteDataAdapter = New SQLiteDataAdapter(selectCommandText, selectConnectionString)
                Return da
            Case Else
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the script in sqlFile as one command against the SQLite file, then adds the DeviceClass
    ''' column and re-applies the Users permission. A non-SQLite type or a failed open returns
    ''' False; an unreadable script file or a SQLite error in the script is thrown to the caller.
    ''' </summary>
    Public Function CreateSQLiteDatabase(sqlFile As String) As Boolean
        If dbType <> DatabaseTypeEnum.Sqlite Then Return False

        ' CreateConnection returns the cached connection if one exists, and then this string is
        ' not used.
        Dim conn As SQLiteConnection = CreateConnection(CreateConnectionString(False))
        Dim str As String
        Using sr = File.OpenRead(sqlFile)
            str = New StreamReader(sr).ReadToEnd
        End Using

        Try
            conn.Open()
        Catch ex As Exception
            Return False
        End Try


        Using cmd As SQLiteCommand = conn.CreateCommand()
            cmd.Connection = conn
            cmd.CommandType = CommandType.Text
            cmd.CommandText = str

            Try
                cmd.ExecuteNonQuery()

            Catch ex As SQLiteException
                Throw ex

            End Try
        End Using

        If conn IsNot Nothing Then
            Try
                ' Closing here lets AddDeviceClassColumnToComponentsTable find the connection
                ' closed and reopen the same cached object.
                conn.Close()
            Catch ex As Exception
            End Try
        End If

        If AddDeviceClassColumnToComponentsTable() = False Then Return False

        'Checks for old file permissions and updates file permissions if necessary.
        'Old permissions are under Local Service but new permissions are required under Users
        RemoveFileSecurity(DatabaseName, "Users", FileSystemRights.FullControl, AccessControlType.Allow)
        AddFileSecurity(DatabaseName, "Users", FileSystemRights.FullControl, AccessControlType.Allow)

        Return True
    End Function

    'Function for adding the COMPONENTS table new in Version 15 
    '   which previously brought CircuitWorks to it's knees
    '   for SQLServer databases when upgraded to Version 15.
    Public Function AddDeviceClassColumnToComponentsTable() As Boolean
        Dim Sql As String
        Dim conn As DbConnection = CreateConnection(CreateConnectionString(False))
        Dim rdr As DbDataReader = Nothing
        Dim da As System.Data.Common.DbDataAdapter = Nothing
        Dim newValue As String = Nothing
        Dim theID As Integer = 0
        Dim defaultTblName As String = clsOptions.Instance.ComponentTableName
        Dim updates As New System.Collections.Generic.List(Of String)

        Try
            'Check first if it has already been added.
            Dim TwiceThrough As Integer = 2
            ' At most two passes: the first over the configured table, and a second over
            ' COMPONENTS only when the configured name is '3DXCOMPONENTS' with its quotes,
            ' compared without regard to case. Any other name stops after one pass.
            While TwiceThrough > 0
                If Not conn Is Nothing Then
                    Dim ds As DataSet = New DataSet()
                    Dim numColumns As Integer = 0

                    ' The cached connection arrives closed from CreateSQLiteDatabase and still
                    ' open from CreateSQLDatabase; it is opened only in the first case.
                    If conn.State = ConnectionState.Closed Then conn.Open()

                    'Checks the current version of the TABLE before attempting to update it.
                    '   In the early days of Version 15 databases the table had a different name.

                    Sql = "SELECT * FROM " & defaultTblName
                    da = CreateDataAdapter(Sql, conn)
                    Using da
                        ' The fill is used only to count the table's columns.
                        da.Fill(ds, "Components")
                        numColumns = ds.Tables(0).Columns.Count
                        ' Exactly 15 columns means a table without DeviceClass; any other count
                        ' goes to the Else branch, which expects the column to be present.
                        If (CompTblColCountVer15 = numColumns) Then
                            'If there are 15 columns only then this needs the new column.
                            'Copy back the RefDesSeed to the new column before populating.
                            Sql = "ALTER TABLE " & defaultTblName & " ADD COLUMN 'DeviceClass' TEXT"

                            Using cmd As System.Data.Common.DbCommand = conn.CreateCommand()
                                cmd.Connection = conn
                                cmd.CommandType = CommandType.Text
                                cmd.CommandText = Sql
                                cmd.ExecuteNonQuery()
                            End Using

                            Sql = "SELECT * FROM " & defaultTblName
                            Using Command As System.Data.Common.DbCommand = conn.CreateCommand()
                                Command.Connection = conn
                                Command.CommandType = CommandType.Text
                                Command.CommandText = Sql

                                ' rdr is declared outside the Using so the Finally block can close
                                ' it if the read loop throws.
                                rdr = Command.ExecuteReader()
                                If rdr IsNot Nothing Then
                                    'Loop through data reader records
                                    'Loop through to add the deviceclass column back in.
                                    While (rdr.Read())
                                        newValue = rdr("RefDesSeed")
                                        theID = rdr("ID")
                                        ' Example: a row with ID 7 and RefDesSeed O'R queues
                                        ' UPDATE COMPONENTS SET DEVICECLASS = 'O''R' WHERE ID = 7;
                                        ' doubling the quote keeps the literal intact.
                                        Sql = "UPDATE " & defaultTblName & " SET DEVICECLASS = '" & Replace(newValue, "'", "''") & "' WHERE ID = " & theID & ""
                                        'Queue the update of the DeviceClass column with the RefDesSeed value
                                        updates.Add(Sql)
                                    End While
                                    ' Updates run once the reader is closed, because some
                                    ' providers allow no other command while a reader is open.
                                    rdr.Close()
                                    RunStatements(conn, updates)
                                End If

                            End Using
                        Else
                            Dim value As String = Nothing
                            Dim ok As Boolean = True

                            'We have the new DEVICECLASS column here so has this database been upgraded before?
                            'In case it has been upgraded already the device class needs to be populated correctly.
                            Sql = "SELECT * FROM " & defaultTblName
                            Using Command As System.Data.Common.DbCommand = conn.CreateCommand()
                                Command.Connection = conn
                                Command.CommandType = CommandType.Text
                                Command.CommandText = Sql

                                rdr = Command.ExecuteReader()
                                If rdr IsNot Nothing Then
                                    'Loop through data reader records
                                    'Loop through to add the deviceclass column back in.
                                    While (rdr.Read())
                                        Try
                                            ' Assigning a database NULL to a String throws, so a
                                            ' NULL DeviceClass lands in the Catch. A missing
                                            ' DeviceClass column also throws there, and the
                                            ' IsDBNull lookup then throws again out to the outer
                                            ' handler.
                                            value = rdr("DeviceClass")
                                        Catch ex As Exception
                                            If IsDBNull(rdr("DeviceClass")) Then
                                                ' Clearing ok stops the blank-value check below from
                                                ' queuing a second update for this row.
                                                ok = False
                                                newValue = rdr("RefDesSeed")
                                                theID = rdr("ID")
                                                Sql = "UPDATE " & defaultTblName & " SET DEVICECLASS = '" & Replace(newValue, "'", "''") & "' WHERE ID = " & theID & ""
                                                'Queue the update of the DeviceClass column with the RefDesSeed value
                                                updates.Add(Sql)
                                            End If
                                        End Try
                                        'Updates the value if it is blank.
                                        If ok And (value Is Nothing Or value = "") Then
                                            newValue = rdr("RefDesSeed")
                                            theID = rdr("ID")
                                            Sql = "UPDATE " & defaultTblName & " SET DEVICECLASS = '" & Replace(newValue, "'", "''") & "' WHERE ID = " & theID & ""
                                            'Queue the update of the DeviceClass column with the RefDesSeed value
                                            updates.Add(Sql)
                                        End If
                                        ' Reset for every row so the flag and value from one row
                                        ' never carry into the next.
                                        ok = True
                                        value = Nothing
                                    End While
                                    ' Updates run once the reader is closed, because some
                                    ' providers allow no other command while a reader is open.
                                    rdr.Close()
                                    RunStatements(conn, updates)
                                End If
                            End Using
                        End If
                    End Using
                End If

                If String.Compare(defaultTblName, "'3DXCOMPONENTS'", True) = 0 Then
                    TwiceThrough -= 1
                    defaultTblName = "COMPONENTS"
                Else
                    TwiceThrough = 0
                End If
            End While

            ' Only a completed run returns True; any exception shows its message and leaves the
            ' function with the default False, which makes both create methods return False.
            Return True

        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            ' Closes a reader left open when an exception interrupted a read loop.
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Runs the queued statements in order on conn, each in its own disposed command, and clears
    ''' the list so the next pass starts empty. The first failing statement throws, and the rest
    ''' stay unrun and still queued.
    ''' </summary>
    Private Shared Sub RunStatements(conn As DbConnection, statements As System.Collections.Generic.List(Of String))
        For Each s As String In statements
            Using cmd As System.Data.Common.DbCommand = conn.CreateCommand()
                cmd.Connection = conn
                cmd.CommandType = CommandType.Text
                cmd.CommandText = s
                cmd.ExecuteNonQuery()
            End Using
        Next
        statements.Clear()
    End Sub

    ''' <summary>
    ''' Connects to the server without naming a database, creates DatabaseName if sys.databases
    ''' lacks it and createDatabase is True, then runs the script file as one batch on that same
    ''' connection. A non-SQL-Server type returns False. SQL errors are rethrown, and a failed open
    ''' or an unreadable file also throws because neither is caught.
    ''' </summary>
    Public Function CreateSQLDatabase(sqlFile As String, Optional createDatabase As Boolean = True) As Boolean
        If dbType <> DatabaseTypeEnum.Sql Then Return False

        Dim conn As SqlConnection = CreateConnection(CreateConnectionString(False))
        Dim str As String
        Using sr = File.OpenRead(sqlFile)
            str = New StreamReader(sr).ReadToEnd
        End Using

        conn.Open()

        Using cmd As SqlCommand = conn.CreateCommand()
            cmd.Connection = conn
            cmd.CommandType = CommandType.Text

            If DatabaseName <> "" And createDatabase Then
                ' The name appears twice: as a literal with single quotes doubled and as a
                ' bracketed identifier with ] doubled, so Lab]1 becomes [Lab]]1].
                cmd.CommandText = "IF NOT EXISTS(select * from sys.databases where name = '" & Replace(DatabaseName, "'", "''") & "')" & vbCr & "CREATE DATABASE [" & Replace(DatabaseName, "]", "]]") & "] COLLATE SQL_Latin1_General_CP1_CI_AS"
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As SqlException
                    Throw
                End Try
            End If

            cmd.CommandText = str
            Try
                cmd.ExecuteNonQuery()
            Catch ex As SqlException
                Throw
            End Try

        End Using

        ' CreateConnection hands the same cached, still-open connection to this step.
        If AddDeviceClassColumnToComponentsTable() = False Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Returns the provider's message on a DbException and the langStr text otherwise; other
    ''' exception types propagate. A connection already cached is tested instead of a new one, and
    ''' useInitialCatalog then has no effect.
    ''' </summary>
    Public Function CheckDatabaseConnection(Optional useInitialCatalog As Boolean = True) As String
        Try
            Dim conn As DbConnection = CreateConnection(CreateConnectionString(useInitialCatalog))
            If Not conn Is Nothing Then
                conn.Open() : conn.Close()
            End If
        Catch ex As DbException
            Return ex.Message
        End Try

        Return clsLanguage.langStr(1416)    'Connection established...
    End Function
    ''' <summary>
    ''' Same test as CheckDatabaseConnection, reduced to True or False.
    ''' </summary>
    Public Function CheckDatabaseConnectionAsBoolean(Optional useInitialCatalog As Boolean = True) As Boolean
        Try
            Dim conn As DbConnection = CreateConnection(CreateConnectionString(useInitialCatalog))
            If Not conn Is Nothing Then
                conn.Open() : conn.Close()
            End If
        Catch ex As DbException
            Return False
        End Try

        Return True
    End Function
#End Region

#Region " IDisposable Support "
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Closes the reader and the connection once; the flag makes repeated calls do nothing. Any
    ''' exception, including one raised when no connection was ever created, is ignored.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            Try
                ClearReader()
                If mDBCon.State = ConnectionState.Open Then mDBCon.Close()
            Catch ex As Exception
            End Try
        End If
        disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Marker attribute: Message tags ID with it, and ToDatabase passes an instance to the helper's
    ''' property writer.
    ''' </summary>
    Public Class ExcludeAttribute
        Inherits Attribute

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' One row of the Messages table, read and written through the helper's property-based methods.
    ''' Most shared members build their own clsDatabase from the Shared connection settings on each
    ''' call and close it before returning.
    ''' </summary>
    Public Class Message
        <Exclude()> Property ID As Integer
        Property MessageType As String
        Property Filename As String
        Property Description As String
        Property Timestamp As String
        Property User As String
        Property IsRead As Integer
        Property Owner As String
        Property IsSynchronised As Integer
        Property ResponseFile As String

        Private mContents As String
        Property MailBox As Integer
            Get
                Return mMailbox
            End Get
            Set(value As Integer)
                mMailbox = value
            End Set
        End Property
        Private mMailbox As String
        Property IsDeleted As Integer

        Property Contents As String
            Get
                Return Me.mContents
            End Get
            Set(value As String)
                Me.mContents = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the SyncTime of the Sync row with the highest ID. With no row or a failed query
        ''' ExecuteScalar gives Nothing, and the function returns the default DateTime.
        ''' </summary>
        Shared Function GetLastSyncTime() As DateTime
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
            Dim rv As Object = Nothing

            rv = db.ExecuteScalar("SELECT SyncTime FROM Sync ORDER BY ID DESC")
            db.Close()
            If rv Is Nothing Then
                Return Nothing
            Else
                Return rv
            End If
        End Function
        ''' <summary>
        ''' Inserts only NoFiles and leaves every other Sync column to the table. ExecuteScalar runs
        ''' the insert, and its result is discarded.
        ''' </summary>
        Shared Sub AddSyncEntry(noFiles As Integer)
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
            db.ExecuteScalar("INSERT INTO Sync (NoFiles) VALUES (" & noFiles.ToString & ")")
            db.Close()
        End Sub
        ''' <summary>
        ''' An argument left at -1 is not changed; with both at -1 nothing is executed and 0 is
        ''' returned. Otherwise the result is the number of rows updated.
        ''' </summary>
        Shared Function UpdateMessage(filename As String, Optional isRead As Integer = -1, Optional isSynchronised As Integer = -1) As Integer
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
            Dim rv As Integer

            Dim sql As String = "UPDATE Messages SET "
            Dim v As String = ""

            If filename = "" Then
                db.Close()
                Return 0
            End If

            If isRead <> -1 Then v = "IsRead=" & isRead.ToString
            If isSynchronised <> -1 Then
                If v <> "" Then v &= ","
                v &= "IsSynchronised=" & isSynchronised.ToString
            End If
            ' A name that is not an existing file is treated as a folder prefix: C:\In\ is trimmed
            ' to C:\In, given one trailing backslash, and matched with LIKE 'C:\In\%'.
            If Not File.Exists(filename) Then
                filename = filename.Trim("\") & "\"
                sql &= v & " WHERE Filename LIKE '" & Replace(filename, "'", "''") & "%'"
            Else
                sql &= v & " WHERE Filename = '" & Replace(filename, "'", "''") & "'"
            End If
            If v <> "" Then
                rv = db.ExecuteNonQuery(sql)
            End If

            db.Close()

            Return rv
        End Function

        ''' <summary>
        ''' Deletes every Messages row; the result is True only when at least one row was removed,
        ''' so an empty table and a failed delete both give False.
        ''' </summary>
        Shared Function ClearMessageTable() As Boolean
            Dim rv As Boolean = False
            Dim sql As String
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)

            sql = "Delete from Messages"
            rv = db.ExecuteNonQuery(sql) <> 0
            db.Close()

            Return rv

        End Function
        ''' <summary>
        ''' Removes rows whose Filename matches exactly, unlike the prefix match in UpdateMessage;
        ''' an empty name returns False without touching the table.
        ''' </summary>
        Shared Function DeleteFileEntry(filename As String) As Boolean
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)

            Dim sql As String = "Delete from Messages"

            If filename = "" Then
                db.Close()
                Return 0
            End If

            sql &= " WHERE Filename = '" & Replace(filename, "'", "''") & "'"
            Dim rv As Boolean = db.ExecuteNonQuery(sql) <> 0

            db.Close()
            Return rv

        End Function
        ''' <summary>
        ''' Returns the matching row's ID converted to Boolean, so any nonzero ID gives True; no
        ''' row, a NULL ID or an empty name gives False.
        ''' </summary>
        Shared Function MessageExists(fileName As String) As Boolean
            Dim sql As String = ""
            Dim rv As Integer = 0
            Dim obj As Object = Nothing
            If fileName <> "" Then
                Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
                sql = "SELECT ID FROM MESSAGES WHERE Filename='" & Replace(fileName, "'", "''") & "'"
                obj = db.ExecuteScalar(sql)
                db.Close()
            End If

            If obj IsNot Nothing Then
                If obj IsNot System.DBNull.Value Then rv = CInt(obj)
            End If

            Return rv
        End Function

        ''' <summary>
        ''' Marks matching rows with IsDeleted=1 instead of removing them; FromDatabase then skips
        ''' them because it requires IsDeleted=0.
        ''' </summary>
        Shared Function DeleteMessage(fileName As String) As Integer
            Dim sql As String = ""
            Dim rv As Integer = 0
            If fileName <> "" Then
                Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
                sql = "UPDATE MESSAGES SET IsDeleted=1 WHERE Filename='" & Replace(fileName, "'", "''") & "'"
                rv = db.ExecuteNonQuery(sql)
                db.Close()
            End If
            Return rv
        End Function
        ''' <summary>
        ''' Sets IsDeleted to -1 and writes each message back; FromDatabase selects only
        ''' IsDeleted=0, so these rows are hidden as well. The first exception ends the loop and is
        ''' shown in a dialog.
        ''' </summary>
        Shared Function DeleteMessages(msgs As Message()) As Integer
            Dim rv As Integer = 0

            If msgs Is Nothing Then
                Return 0
            End If

            Try
                For Each msg As Message In msgs
                    msg.IsDeleted = -1
                    msg.ToDatabase(True)
                Next

            Catch ex As Exception
                MessageBox.Show("DELETE ERROR:" & ex.Message)
            End Try

            Return rv

        End Function
        ''' <summary>
        ''' Uses one connection for all names and skips empty ones; rv keeps only the count from the
        ''' last statement run.
        ''' </summary>
        Shared Function DeleteMessages(fileNames As String()) As Integer
            Dim sql As String = ""
            Dim rv As Integer = 0

            If fileNames Is Nothing Then
                Return 0
            End If
            Try
                Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
                For Each fileName As String In fileNames
                    If fileName <> "" Then
                        sql = "UPDATE MESSAGES SET IsDeleted=1 WHERE Filename='" & Replace(fileName, "'", "''") & "'"
                        rv = db.ExecuteNonQuery(sql)
                    End If
                Next
                db.Close()

            Catch ex As Exception
                MessageBox.Show("DELETE ERROR:" & ex.Message)
            End Try

            Return rv

        End Function
        ''' <summary>
        ''' The key passed to the helper is ID when the message already has one and Filename when ID
        ''' is 0, so unsaved messages are matched by file name. Helper errors are shown in a dialog,
        ''' and 0 is returned.
        ''' </summary>
        Function ToDatabase(update As Boolean) As Integer
            Dim rv As Integer
            Dim pk As DatabaseHelperFunctions.Fields = New DatabaseHelperFunctions.Fields()
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)

            If ID <> 0 Then
                pk.Add(New DatabaseHelperFunctions.Field("ID", GetType(Integer), Nothing))
            Else
                pk.Add(New DatabaseHelperFunctions.Field("Filename", GetType(String), Nothing))
            End If

            Try
                rv = db.Helper.PropertiesToDatabase(db.CreateConnection(), Me, "Messages", pk, False, 255, False, New ExcludeAttribute(), Nothing, update)

            Catch ex As Exception
                MessageBox.Show(clsLanguage.langStr(1391) & ": " & ex.Message, "CircuitWorks", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            db.Close()
            Return rv
        End Function


        ''' <summary>
        ''' Builds the WHERE clause step by step: unread only when getRead is False, unsynchronised
        ''' only when getSynchronised is False, a Filename prefix when one is given, and always the
        ''' mailbox and IsDeleted=0. An empty name with getRead True, getSynchronised False and
        ''' mailbox 2 gives WHERE ISSYNCHRONISED=0 AND MailBox=2 AND IsDeleted=0 ORDER BY ID DESC.
        ''' </summary>
        Shared Function FromDatabase(Filename As String, getRead As Boolean, getSynchronised As Boolean, mailBox As Integer) As Message()
            Dim db As clsDatabase = New clsDatabase(mDbType, mDatabaseName, mSQLServerName, mUserId, mPassword, mIntegratedSecurity)
            Dim sql As String = "SELECT * FROM MESSAGES"
            Dim where As String = ""
            Dim sdr As DbDataReader
            Dim rv As Message() = Nothing

            If getRead = False Then where = " WHERE ISREAD=0"
            If getSynchronised = False Then
                If where <> "" Then
                    where &= " AND ISSYNCHRONISED=0"
                Else
                    where &= " WHERE ISSYNCHRONISED=0"
                End If
            End If
            If Filename <> "" Then
                If where <> "" Then
                    where &= " AND Filename LIKE '" & Replace(Filename, "'", "''") & "%'"
                Else
                    where &= " WHERE Filename LIKE '" & Replace(Filename, "'", "''") & "%'"
                End If
            End If
            If where <> "" Then
                where &= " AND MailBox=" & mailBox.ToString & " AND IsDeleted=0"
            Else
                where &= " WHERE MailBox=" & mailBox.ToString & " AND IsDeleted=0"
            End If

            sql &= where & " ORDER BY ID DESC"
            Try
                sdr = db.CreateReader(sql)

                Dim msg As Message
                Dim msgUB As Integer
                ' Rows arrive newest first and the array grows by one element per row; it stays
                ' Nothing when no row matches or the reader could not be created.
                If sdr IsNot Nothing Then
                    While sdr.Read
                        ReDim Preserve rv(msgUB)
                        msg = New Message
                        db.Helper.PropertiesFromDataReader(sdr, msg, False)
                        rv(msgUB) = msg

                        msgUB += 1
                    End While
                End If
            Finally
                ' Close also closes the reader, and running it in Finally does so even when
                ' filling a message throws.
                db.Close()
            End Try

            Return rv
        End Function
    End Class

End Class
