Imports System.IO
Imports System.Data.Common
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports cwOPTDEF
Imports cwUDTDEF

''' <summary>
''' The component library: the parts the program has built or was given, kept in the library database
''' (SQLite file ecadlib.db in the options' database folder, or SQL Server), with their predefined and
''' custom property values, the platform ids of parts and boards in platform mode, and the check-in of
''' part files to the document management vault.
''' </summary>
Public Class clsLibrary

    Public Const DesktopTableName As String = "Components"
    Public Const PlatformTableName As String = "'3DXCOMPONENTS'"
    Public Const DatabaseFileName As String = "ecadlib.db"
    Public Const SchemaFileName As String = "createdb.sql"

    ' Columns of a library row, in the order ComponentValues gives them.
    Private Shared ReadOnly ComponentColumns As String() = {"Name", "PartNumber", "Location", "Part", "Configuration", "Height", "Orientation", "RefDesSeed", "ComponentType", "CadSystem", "XOffset", "YOffset", "Rotation", "ZOffset", "DeviceClass"}

    Private Shared mInstance As clsLibrary

    Private mDb As clsDatabase
    Private mDatabaseFile As String = ""
    Private mUsesSQLServer As Boolean
    Private mPDM As IPdm

#Region "Instance and set-up"
    ''' <summary>The library of the current options, set up on first use.</summary>
    Public Shared Function Instance() As clsLibrary
        If mInstance Is Nothing Then
            mInstance = New clsLibrary
            mInstance.SetupCWLibrary("", True)
        End If
        Return mInstance
    End Function

    ''' <summary>A library over the database in DatabasePath (a folder, or a .db file), apart from the shared one.</summary>
    Public Shared Function CreateInstance(DatabasePath As String, Optional CreateTables As Boolean = True) As clsLibrary
        Dim library As New clsLibrary
        library.SetupCWLibrary(DatabasePath, CreateTables)
        Return library
    End Function

    ''' <summary>
    ''' The components table of the current mode: the platform table when working with the platform, else the desktop one.
    ''' </summary>
    Public ReadOnly Property ComponentTableName As String
        Get
            If clsOptions.Instance.IsSwXDotWorks Or clsOptions.Instance.Is3DEXPConnector Then Return PlatformTableName
            Return DesktopTableName
        End Get
    End Property

    ''' <summary>True when the options now name another database than the one this library was set up on.</summary>
    Public ReadOnly Property DBLocationChanged As Boolean
        Get
            If clsOptions.Instance.UseSQLServer <> mUsesSQLServer Then Return True
            If mUsesSQLServer Then Return False
            Return Not String.Equals(DatabaseFile(""), mDatabaseFile, StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Opens the library database named by DatabasePath (empty: the options' database folder; SQL Server when the
    ''' options say so). With CreateTables a missing database is created and missing tables are added from the schema
    ''' file beside this assembly.
    ''' </summary>
    Public Function SetupCWLibrary(Optional DatabasePath As String = "", Optional CreateTables As Boolean = True) As Boolean
        If mDb IsNot Nothing Then mDb.Close()
        If clsOptions.Instance.ComponentTableName = "" Then clsOptions.Instance.ComponentTableName = ComponentTableName

        Try
            If clsOptions.Instance.UseSQLServer Then
                mUsesSQLServer = True
                mDatabaseFile = ""
                mDb = New clsDatabase(clsDatabase.DatabaseTypeEnum.Sql, clsOptions.AppFolderName, clsOptions.Instance.SQLServerName, clsOptions.Instance.SQLUser, clsOptions.Instance.SQLPassword, clsOptions.Instance.UseWindowsAuthentication)
                If mDb.Exists() Then Return True
                If Not CreateTables Then Return False
                Return mDb.CreateSQLDatabase(SchemaFile)
            End If

            mUsesSQLServer = False
            mDatabaseFile = DatabaseFile(DatabasePath)
            Dim isNew As Boolean = Not File.Exists(mDatabaseFile)
            If isNew And Not CreateTables Then Return False
            mDb = New clsDatabase(clsDatabase.DatabaseTypeEnum.Sqlite, mDatabaseFile)
            If CreateTables Then Return mDb.CreateSQLiteDatabase(SchemaFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function DatabaseFile(DatabasePath As String) As String
        If DatabasePath = "" Then DatabasePath = clsLocalOptions.Instance.DatabasePath
        If Path.GetExtension(DatabasePath) <> "" Then Return DatabasePath
        Return Combine(DatabasePath, DatabaseFileName)
    End Function

    Private Shared Function SchemaFile() As String
        ' CodeBase is where the assembly was loaded from, also when a test runner runs a shadow copy of it.
        Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(clsLibrary).Assembly.CodeBase).LocalPath), SchemaFileName)
    End Function

    ''' <summary>True when the SQLite library file holds the table (by default the components table of the current mode).</summary>
    Public Function IsTableExists(DatabaseFile As String, Optional TableName As String = "") As Boolean
        If Not File.Exists(DatabaseFile) Then Return False
        Dim name As String = If(TableName = "", ComponentTableName, TableName).Trim("'"c)
        Try
            Using conn As New SQLiteConnection("Data Source=" & DatabaseFile & ";Version=3;FailIfMissing=True")
                conn.Open()
                Using cmd As New SQLiteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name=@p0 COLLATE NOCASE", conn)
                    cmd.Parameters.AddWithValue("@p0", name)
                    Return CInt(cmd.ExecuteScalar()) > 0
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Paths"
    ''' <summary>The folder part of a path, with its separator: "C:\Lib\part.sldprt" gives "C:\Lib\".</summary>
    Public Function PathOnly(FullPath As String) As String
        If FullPath Is Nothing Then Return ""
        Dim i As Integer = FullPath.LastIndexOfAny(New Char() {"\"c, "/"c})
        If i < 0 Then Return ""
        Return FullPath.Substring(0, i + 1)
    End Function

    ''' <summary>The file name of a path, with its extension.</summary>
    Public Function NameOnly(FullPath As String) As String
        If FullPath Is Nothing Then Return ""
        Return FullPath.Substring(PathOnly(FullPath).Length)
    End Function

    ''' <summary>The file name of a path, without its extension.</summary>
    Public Function ShortNameOnly(FullPath As String) As String
        Dim name As String = NameOnly(FullPath)
        Dim i As Integer = name.LastIndexOf("."c)
        If i < 0 Then Return name
        Return name.Substring(0, i)
    End Function

    Private Function JoinPath(Location As String, Part As String) As String
        If Part = "" Then Return ""
        If Location = "" Then Location = clsOptions.Instance.ComponentPath
        Return Combine(Location, Part)
    End Function

    ' Joins with the separator the folder already uses.
    Private Shared Function Combine(Folder As String, Name As String) As String
        If Folder = "" Then Return Name
        If Folder.EndsWith("\") Or Folder.EndsWith("/") Then Return Folder & Name
        If Folder.Contains("\") Then Return Folder & "\" & Name
        Return Folder & "/" & Name
    End Function
#End Region

#Region "Database access"
    Private Function TableFor(TableName As String) As String
        If TableName Is Nothing OrElse TableName = "" Then Return ComponentTableName
        If String.Equals(TableName, DesktopTableName, StringComparison.OrdinalIgnoreCase) Then Return DesktopTableName
        If String.Equals(TableName, PlatformTableName, StringComparison.OrdinalIgnoreCase) Then Return PlatformTableName
        Throw New ArgumentException("Not a components table: " & TableName)
    End Function

    Private Shared Function IsPlatformTable(TableName As String) As Boolean
        Return TableName = PlatformTableName
    End Function

    Private Function Command(Sql As String, ParamArray Values() As Object) As DbCommand
        Dim cmd As DbCommand = mDb.CreateCommand(Sql, mDb.CreateConnection("", True), Nothing)
        For i As Integer = 0 To Values.Length - 1
            Dim p As DbParameter = cmd.CreateParameter()
            p.ParameterName = "@p" & i.ToString
            p.Value = If(Values(i), DBNull.Value)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Private Function Execute(Sql As String, ParamArray Values() As Object) As Integer
        Using cmd As DbCommand = Command(Sql, Values)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function Scalar(Sql As String, ParamArray Values() As Object) As Object
        Using cmd As DbCommand = Command(Sql, Values)
            Dim rv As Object = cmd.ExecuteScalar()
            If rv Is DBNull.Value Then Return Nothing
            Return rv
        End Using
    End Function

    Private Function ReadComponents(Sql As String, ParamArray Values() As Object) As clsComponent()
        Dim list As New List(Of clsComponent)
        Using cmd As DbCommand = Command(Sql, Values)
            Using rdr As DbDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    list.Add(ReadComponent(rdr))
                End While
            End Using
        End Using
        Return list.ToArray()
    End Function

    Private Shared Function Column(rdr As DbDataReader, Name As String) As Object
        For i As Integer = 0 To rdr.FieldCount - 1
            If String.Equals(rdr.GetName(i), Name, StringComparison.OrdinalIgnoreCase) Then
                If rdr.IsDBNull(i) Then Return Nothing
                Return rdr.GetValue(i)
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function Text(rdr As DbDataReader, Name As String) As String
        Dim v As Object = Column(rdr, Name)
        If v Is Nothing Then Return ""
        Return Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Number(rdr As DbDataReader, Name As String) As Double
        Return ToNumber(Column(rdr, Name))
    End Function

    Private Shared Function ToNumber(Value As Object) As Double
        If Value Is Nothing Then Return 0
        Dim d As Double
        If Double.TryParse(Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
        Return 0
    End Function

    Private Shared Function ToOrientation(Value As String) As clsComponent.enmOrientation
        Dim n As Integer
        If Integer.TryParse(Value, n) Then Return CType(n, clsComponent.enmOrientation)
        Try
            Return CType([Enum].Parse(GetType(clsComponent.enmOrientation), Value, True), clsComponent.enmOrientation)
        Catch ex As Exception
            Return clsComponent.enmOrientation.NotSpecified
        End Try
    End Function

    ''' <summary>A component made from one library row. The stored height is in metres, the model's in millimetres.</summary>
    Private Function ReadComponent(rdr As DbDataReader) As clsComponent
        Dim comp As New clsComponent
        comp.ID = Text(rdr, "ID")
        comp.Name = Text(rdr, "Name")
        comp.PartNumber = Text(rdr, "PartNumber")
        comp.CADPath = JoinPath(Text(rdr, "Location"), Text(rdr, "Part"))
        comp.CADConfig = Text(rdr, "Configuration")
        comp.Height = Number(rdr, "Height") * 1000
        comp.Orientation = ToOrientation(Text(rdr, "Orientation"))
        comp.RefDesPrefix = Text(rdr, "RefDesSeed")
        comp.Type = CType(CInt(Number(rdr, "ComponentType")), clsBaseComponent.ComponentType)
        comp.CADSystem = CInt(Number(rdr, "CadSystem"))
        comp.Shape.Xpos = Number(rdr, "XOffset")
        comp.Shape.Ypos = Number(rdr, "YOffset")
        comp.Shape.Rotation = Number(rdr, "Rotation")
        comp.Shape.Zpos = Number(rdr, "ZOffset")
        comp.DeviceClass = Text(rdr, "DeviceClass")
        comp.swDocID = Text(rdr, "PLMID")
        Return comp
    End Function

    ''' <summary>The values of ComponentColumns for a component whose file lies in Location (empty: its own folder).</summary>
    Private Function ComponentValues(Component As clsBaseComponent, Location As String) As Object()
        Dim comp As clsComponent = TryCast(Component, clsComponent)
        If Location = "" Then Location = PathOnly(Component.CADPath) Else Location = PathOnly(Location)
        Dim refDes As String = ""
        Dim config As String = ""
        Dim orientation As Integer = 0
        Dim deviceClass As String = ""
        If comp IsNot Nothing Then
            refDes = If(comp.RefDesPrefix, "")
            config = If(comp.CADConfig, "")
            orientation = CInt(comp.Orientation)
            deviceClass = If(comp.DeviceClass, "")
        End If
        If deviceClass = "" Then deviceClass = refDes
        Return New Object() {If(Component.Name, ""), If(Component.PartNumber, ""), Location, NameOnly(Component.CADPath), config,
                             Component.Height / 1000, orientation.ToString, refDes, CInt(Component.Type), CInt(Component.CADSystem),
                             Component.Shape.Xpos, Component.Shape.Ypos, Component.Shape.Rotation, Component.Shape.Zpos, deviceClass}
    End Function

    Private Function InsertRow(TableName As String, Values() As Object, PLMID As String) As Integer
        Dim names As New List(Of String)(ComponentColumns)
        Dim all As New List(Of Object)(Values)
        If IsPlatformTable(TableName) Then
            names.Add("PLMID")
            all.Add(If(PLMID = "", "Temp", PLMID))
        End If
        Dim marks As New List(Of String)
        For i As Integer = 0 To names.Count - 1
            marks.Add("@p" & i.ToString)
        Next
        Execute("INSERT INTO " & TableName & " ([" & String.Join("],[", names) & "]) VALUES (" & String.Join(",", marks) & ")", all.ToArray)
        Return CInt(ToNumber(Scalar("SELECT MAX(ID) FROM " & TableName)))
    End Function

    Private Function UpdateRow(TableName As String, ID As Integer, Values() As Object, PLMID As String) As Boolean
        Dim sets As New List(Of String)
        Dim all As New List(Of Object)(Values)
        For i As Integer = 0 To ComponentColumns.Length - 1
            sets.Add("[" & ComponentColumns(i) & "]=@p" & i.ToString)
        Next
        If PLMID IsNot Nothing AndAlso IsPlatformTable(TableName) Then
            sets.Add("[PLMID]=@p" & all.Count.ToString)
            all.Add(PLMID)
        End If
        all.Add(ID)
        Return Execute("UPDATE " & TableName & " SET " & String.Join(",", sets) & " WHERE ID=@p" & (all.Count - 1).ToString, all.ToArray) > 0
    End Function
#End Region

#Region "Components"
    ''' <summary>Every component of the table (empty: the current mode's); Found tells whether there was any.</summary>
    Public Function GetAllComponents(ByRef Found As Boolean, Optional TableName As String = "") As clsComponent()
        Dim comps As clsComponent() = ReadComponents("SELECT * FROM " & TableFor(TableName) & " ORDER BY ID")
        Found = comps.Length > 0
        Return comps
    End Function

    ''' <summary>The components that meet a WHERE clause made by the library window from its column filters.</summary>
    Public Function GetFilteredComponents(WhereClause As String, ByRef Found As Boolean, Optional TableName As String = "") As clsComponent()
        Dim comps As clsComponent() = ReadComponents("SELECT * FROM " & TableFor(TableName) & " " & WhereClause & " ORDER BY ID")
        Found = comps.Length > 0
        Return comps
    End Function

    ''' <summary>The components that meet a WHERE clause on component IDs (from a custom property filter).</summary>
    Public Function GetCustomPropertyFilteredComponents(WhereClause As String, ByRef Found As Boolean) As clsComponent()
        Return GetFilteredComponents(WhereClause, Found)
    End Function

    Public Function GetComponent(ID As Integer, ByRef Success As Boolean, Optional TableName As String = "") As clsComponent
        Dim comps As clsComponent() = ReadComponents("SELECT * FROM " & TableFor(TableName) & " WHERE ID=@p0", ID)
        Success = comps.Length > 0
        If Not Success Then Return Nothing
        GetFromPDMIfMissing(comps(0).CADPath)
        Return comps(0)
    End Function

    ''' <summary>
    ''' Looks up the library entry of a name and part number in the components table of the current mode; ComponentID
    ''' gets its ID (0 when there is none) and FoundHeight its height in metres. With MatchHeight the entry's height must
    ''' also be Height (metres). The CAD system is not part of the match. The vault ids are not kept in the library and
    ''' come back empty.
    ''' </summary>
    Public Function FindComponent(Name As String, PartNumber As String, Height As String, CadSystem As String, ByRef ComponentID As Integer, ByRef FoundHeight As Double, ByRef VaultID As String, ByRef VaultFolderID As String, Optional MatchHeight As Integer = 0) As Boolean
        ComponentID = 0
        FoundHeight = 0
        VaultID = ""
        VaultFolderID = ""
        Using cmd As DbCommand = Command("SELECT ID, Height FROM " & ComponentTableName & " WHERE UPPER(Name)=UPPER(@p0) AND UPPER(PartNumber)=UPPER(@p1) ORDER BY ID", If(Name, ""), If(PartNumber, ""))
            Using rdr As DbDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    If MatchHeight = 0 OrElse Math.Abs(Number(rdr, "Height") - ToNumber(Height)) < 0.0000001 Then
                        ComponentID = CInt(Number(rdr, "ID"))
                        FoundHeight = Number(rdr, "Height")
                        Return True
                    End If
                End While
            End Using
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Adds a component to the table (empty: the current mode's), its file taken to lie in Location (empty: its own
    ''' folder). In the platform table the row keeps the component's platform id, or while it has none "Temp": not yet
    ''' saved on the platform. The component gets the new row's ID.
    ''' </summary>
    Public Function AddComponent(Component As clsBaseComponent, Optional Location As String = "", Optional TableName As String = "", Optional SetPLMID As Boolean = False) As Boolean
        Try
            Dim id As Integer = InsertRow(TableFor(TableName), ComponentValues(Component, Location), If(Component.swDocID, ""))
            If id = 0 Then Return False
            Component.ID = id.ToString
            ' Its part is the library's now: the component counts as built (a caller modelling it sets its own state after).
            Component.Buildstatus = clsBaseComponent.enmBuildStatus.Built
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes a component over the library row ID. The row's platform id is replaced by the component's when it has
    ''' one, and with SetPLMID even by an empty one.
    ''' </summary>
    Public Function UpdateComponent(ID As Integer, Component As clsBaseComponent, Optional Location As String = "", Optional TableName As String = "", Optional SetPLMID As Boolean = False) As Boolean
        Try
            Return UpdateRow(TableFor(TableName), ID, ComponentValues(Component, Location), If(SetPLMID OrElse Component.swDocID <> "", If(Component.swDocID, ""), Nothing))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a component given as text, as read from an import file. With ShowErrors a failure is shown to the user.
    ''' Spare takes a column of the file that the library does not keep.
    ''' </summary>
    Public Function AddComponentAsText(ShowErrors As Boolean, Name As String, PartNumber As String, Location As String, Part As String, Configuration As String, Height As String, Orientation As String, RefDesSeed As String, ComponentType As Integer, CadSystem As Integer, XOffset As Double, YOffset As Double, Rotation As Double, Spare As Double, ZOffset As Double, DeviceClass As String, PLMID As String) As Boolean
        Try
            If DeviceClass = "" Then DeviceClass = If(RefDesSeed, "")
            Dim values As Object() = {If(Name, ""), If(PartNumber, ""), If(Location, ""), If(Part, ""), If(Configuration, ""), ToNumber(Height),
                                      If(Orientation, ""), If(RefDesSeed, ""), ComponentType, CadSystem, XOffset, YOffset, Rotation, ZOffset, DeviceClass}
            Return InsertRow(ComponentTableName, values, If(PLMID, "")) > 0
        Catch ex As Exception
            If ShowErrors Then MessageBox.Show(ex.Message, clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Public Function DeleteComponent(ID As Integer, Optional TableName As String = "") As Boolean
        Try
            Return Execute("DELETE FROM " & TableFor(TableName) & " WHERE ID=@p0", ID) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Deletes the platform rows of a document: a board by its file name without extension, a part by its file name.</summary>
    Public Function DeleteComponent2(DocumentName As String, IsBoard As Boolean) As Boolean
        Try
            Return Execute("DELETE FROM " & PlatformTableName & DocumentWhere(IsBoard), DocumentFile(DocumentName, IsBoard), CInt(clsBaseComponent.ComponentType.BOARD)) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks the component up in the library by name and part number (with MatchSubstring, part numbers that contain
    ''' it). Found, UpdateFromLibrary gives the component the library's ID, part file, configuration, orientation,
    ''' reference designator prefix, offsets and platform id (through the export wizard it keeps its own part file)
    ''' and marks it built; found with AddToLibrary alone, the library takes the component's values. Not found,
    ''' AddToLibrary adds a component that has a part file. MatchedLibrary tells whether an entry was found.
    ''' </summary>
    Public Function IsComponentInLibrary(Component As clsBaseComponent, Optional AddToLibrary As Boolean = False, Optional UpdateFromLibrary As Boolean = True, Optional MatchSubstring As Boolean = False, Optional ByRef MatchedLibrary As Boolean = False, Optional ThroughExportWizard As Boolean = False) As Boolean
        MatchedLibrary = False
        If Component Is Nothing OrElse mDb Is Nothing Then Return False
        Dim table As String = ComponentTableName
        Dim comps As clsComponent()
        Try
            If MatchSubstring Then
                comps = ReadComponents("SELECT * FROM " & table & " WHERE UPPER(Name)=UPPER(@p0) AND UPPER(PartNumber) LIKE UPPER(@p1) ORDER BY ID", If(Component.Name, ""), "%" & If(Component.PartNumber, "") & "%")
            Else
                comps = ReadComponents("SELECT * FROM " & table & " WHERE UPPER(Name)=UPPER(@p0) AND UPPER(PartNumber)=UPPER(@p1) ORDER BY ID", If(Component.Name, ""), If(Component.PartNumber, ""))
            End If
        Catch ex As Exception
            Return False
        End Try

        If comps.Length = 0 Then
            If Not AddToLibrary OrElse Component.CADPath = "" Then Return False
            Return AddComponent(Component, "", table, True)
        End If

        MatchedLibrary = True
        Dim found As clsComponent = comps(0)
        If UpdateFromLibrary Then
            Component.ID = found.ID
            If Not ThroughExportWizard Then Component.CADPath = found.CADPath
            Component.Shape.Xpos = found.Shape.Xpos
            Component.Shape.Ypos = found.Shape.Ypos
            Component.Shape.Rotation = found.Shape.Rotation
            Component.Shape.Zpos = found.Shape.Zpos
            If found.swDocID <> "" Then Component.swDocID = found.swDocID
            ' Its part is the library's: the component counts as built, as for one just added.
            Component.Buildstatus = clsBaseComponent.enmBuildStatus.Built
            Dim comp As clsComponent = TryCast(Component, clsComponent)
            If comp IsNot Nothing Then
                comp.CADConfig = found.CADConfig
                comp.Orientation = found.Orientation
                comp.DeviceClass = found.DeviceClass
                If comp.RefDesPrefix = "" Then comp.RefDesPrefix = found.RefDesPrefix
            End If
            GetFromPDMIfMissing(Component.CADPath)
        ElseIf AddToLibrary Then
            Component.ID = found.ID
            Return UpdateComponent(CInt(found.ID), Component, "", table, True)
        End If
        Return True
    End Function
#End Region

#Region "Boards and platform documents"
    ' The rows of a document, by its file name (DocumentFile): a board's row, or any row, a board's too, as the library
    ' window takes each row for a part.
    ' Its two values are parameters First and First + 1.
    Private Shared Function DocumentWhere(IsBoard As Boolean, Optional First As Integer = 0) As String
        Dim name As String = "@p" & First.ToString
        Dim board As String = "@p" & (First + 1).ToString
        If IsBoard Then Return " WHERE UPPER(Part)=UPPER(" & name & ") AND COALESCE(ComponentType,0)=" & board
        Return " WHERE UPPER(Part)=UPPER(" & name & ")"
    End Function

    ''' <summary>The file name a document's rows are found by: a board, named by its file name without extension, with
    ''' the part extension.</summary>
    Private Shared Function DocumentFile(DocumentName As String, IsBoard As Boolean) As String
        Return If(DocumentName, "") & If(IsBoard, clsOptions.Instance.CADPartExt, "")
    End Function

    ''' <summary>Whether the board is in the platform table (by its file name); BoardID gets its row ID.</summary>
    Public Function IsBoardInLibrary(Board As clsBaseComponent, ByRef BoardID As String) As Boolean
        BoardID = ""
        Try
            Dim id As Object = Scalar("SELECT ID FROM " & PlatformTableName & DocumentWhere(True) & " ORDER BY ID", NameOnly(Board.CADPath), CInt(clsBaseComponent.ComponentType.BOARD))
            If id Is Nothing Then Return False
            BoardID = Convert.ToString(id)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Adds a board to the platform table with its platform id; its file lies in Location (empty: its own folder).</summary>
    Public Function AddBoardComponent(Board As clsBaseComponent, PLMID As String, Location As String) As Boolean
        Try
            Dim values As Object() = ComponentValues(Board, Location)
            values(8) = CInt(clsBaseComponent.ComponentType.BOARD)
            Dim id As Integer = InsertRow(PlatformTableName, values, If(PLMID, ""))
            If id = 0 Then Return False
            Board.ID = id.ToString
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the board's name, file and platform id over its platform row.</summary>
    Public Function UpdateBoard(ID As Integer, Board As clsBaseComponent) As Boolean
        Try
            Dim values As Object() = ComponentValues(Board, "")
            values(8) = CInt(clsBaseComponent.ComponentType.BOARD)
            Return UpdateRow(PlatformTableName, ID, values, If(Board.swDocID, ""))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The platform id of a document (a board by its file name without extension, a part by its file name); False when it has no row.</summary>
    Public Function GetPLMIDForDocument(DocumentName As String, ByRef PLMID As String, IsBoard As Boolean) As Boolean
        PLMID = ""
        Try
            Using cmd As DbCommand = Command("SELECT PLMID FROM " & PlatformTableName & DocumentWhere(IsBoard) & " ORDER BY ID", DocumentFile(DocumentName, IsBoard), CInt(clsBaseComponent.ComponentType.BOARD))
                Using rdr As DbDataReader = cmd.ExecuteReader()
                    If Not rdr.Read() Then Return False
                    PLMID = Text(rdr, "PLMID")
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The local (cached) file of a document in the platform table; False when it has no row.</summary>
    Public Function GetCachePathForDocument(DocumentName As String, ByRef CachePath As String, IsBoard As Boolean) As Boolean
        CachePath = ""
        Try
            Using cmd As DbCommand = Command("SELECT Location, Part FROM " & PlatformTableName & DocumentWhere(IsBoard) & " ORDER BY ID", DocumentFile(DocumentName, IsBoard), CInt(clsBaseComponent.ComponentType.BOARD))
                Using rdr As DbDataReader = cmd.ExecuteReader()
                    If Not rdr.Read() Then Return False
                    CachePath = JoinPath(Text(rdr, "Location"), Text(rdr, "Part"))
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Sets the platform id of a document's rows (a board by its file name without extension, a part by its file name).</summary>
    Public Function UpdatePLMIDForDocument(DocumentName As String, PLMID As String, IsBoard As Boolean) As Boolean
        Try
            Return Execute("UPDATE " & PlatformTableName & " SET PLMID=@p0" & DocumentWhere(IsBoard, 1), If(PLMID, ""), DocumentFile(DocumentName, IsBoard), CInt(clsBaseComponent.ComponentType.BOARD)) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Sets the local file of the document with a platform id (a board's row, or any row); False when no row has that id.</summary>
    Public Function UpdatePathForDocument(PLMID As String, DocumentPath As String, IsBoard As Boolean) As Boolean
        Try
            Dim kind As String = If(IsBoard, " AND COALESCE(ComponentType,0)=@p3", "")
            Return Execute("UPDATE " & PlatformTableName & " SET Location=@p0, Part=@p1 WHERE PLMID=@p2" & kind,
                           PathOnly(DocumentPath), NameOnly(DocumentPath), If(PLMID, ""), CInt(clsBaseComponent.ComponentType.BOARD)) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Properties"
    Private Function NamesOf(TableName As String) As List(Of KeyValuePair(Of Integer, String))
        Dim list As New List(Of KeyValuePair(Of Integer, String))
        Using cmd As DbCommand = Command("SELECT ID, Name FROM " & TableName & " ORDER BY ID")
            Using rdr As DbDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    list.Add(New KeyValuePair(Of Integer, String)(CInt(Number(rdr, "ID")), Text(rdr, "Name")))
                End While
            End Using
        End Using
        Return list
    End Function

    Private Function ValueOf(TableName As String, ComponentID As Integer, PropertyID As Integer) As String
        Dim v As Object = Scalar("SELECT Value FROM " & TableName & " WHERE ComponentID=@p0 AND PropertyID=@p1", ComponentID, PropertyID)
        If v Is Nothing Then Return Nothing
        Return Convert.ToString(v)
    End Function

    Private Function SetValue(TableName As String, ComponentID As Integer, PropertyID As Integer, Value As String) As Boolean
        If Execute("UPDATE " & TableName & " SET Value=@p0 WHERE ComponentID=@p1 AND PropertyID=@p2", If(Value, ""), ComponentID, PropertyID) > 0 Then Return True
        Return Execute("INSERT INTO " & TableName & " (ComponentID, PropertyID, Value) VALUES (@p0, @p1, @p2)", ComponentID, PropertyID, If(Value, "")) > 0
    End Function

    ''' <summary>The predefined properties: (ID, name), in ID order.</summary>
    Public Function GetAllProperties() As List(Of KeyValuePair(Of Integer, String))
        Return NamesOf("Properties")
    End Function

    ''' <summary>The custom properties the user added: (ID, name), in ID order.</summary>
    Public Function GetAllCustomProperties() As List(Of KeyValuePair(Of Integer, String))
        Return NamesOf("CustomProperties")
    End Function

    ''' <summary>A component's value of a predefined property; Nothing when it has none.</summary>
    Public Function GetComponentPropertiesValue(ComponentID As Integer, PropertyID As Integer) As String
        Return ValueOf("ComponentProperties", ComponentID, PropertyID)
    End Function

    ''' <summary>A component's value of a custom property; Nothing when it has none.</summary>
    Public Function GetCustomComponentPropertiesValue(ComponentID As Integer, PropertyID As Integer) As String
        Return ValueOf("CustomComponentProperties", ComponentID, PropertyID)
    End Function

    ''' <summary>Adds or updates a component's predefined property value. With ShowErrors a failure is shown.</summary>
    Public Function AddComponentPropertyValueAsText(ShowErrors As Boolean, ComponentID As Integer, PropertyID As Integer, Value As String) As Boolean
        Try
            Return SetValue("ComponentProperties", ComponentID, PropertyID, Value)
        Catch ex As Exception
            If ShowErrors Then MessageBox.Show(ex.Message, clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>Adds or updates a component's custom property value. With ShowErrors a failure is shown.</summary>
    Public Function AddCustomPropertyValueAsText(ShowErrors As Boolean, ComponentID As Integer, PropertyID As Integer, Value As String) As Boolean
        Try
            Return SetValue("CustomComponentProperties", ComponentID, PropertyID, Value)
        Catch ex As Exception
            If ShowErrors Then MessageBox.Show(ex.Message, clsOptions.Instance.AppName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>Adds a custom property name and returns its ID (the existing one when the name is there already).</summary>
    Public Function AddNewCustomProperty(Name As String) As Integer
        Dim id As Object = Scalar("SELECT ID FROM CustomProperties WHERE Name=@p0", If(Name, ""))
        If id IsNot Nothing Then Return CInt(ToNumber(id))
        Execute("INSERT INTO CustomProperties (Name) VALUES (@p0)", If(Name, ""))
        Return CInt(ToNumber(Scalar("SELECT MAX(ID) FROM CustomProperties")))
    End Function

    ''' <summary>Gives a component a value of a custom property (adds or updates).</summary>
    Public Function AddNewCustomPropertyValue(ComponentID As Integer, PropertyID As Integer, Value As String) As Boolean
        Return SetValue("CustomComponentProperties", ComponentID, PropertyID, Value)
    End Function

    Public Function InsertIntoCustomComponentPropertyValue(ComponentID As Integer, PropertyID As Integer, Value As String) As Boolean
        Return Execute("INSERT INTO CustomComponentProperties (ComponentID, PropertyID, Value) VALUES (@p0, @p1, @p2)", ComponentID, PropertyID, If(Value, "")) > 0
    End Function

    Public Function UpdateCustomComponentPropertyValue(Value As String, ComponentID As Integer, PropertyID As Integer) As Boolean
        Return Execute("UPDATE CustomComponentProperties SET Value=@p0 WHERE ComponentID=@p1 AND PropertyID=@p2", If(Value, ""), ComponentID, PropertyID) > 0
    End Function

    ''' <summary>Deletes every component's value of a custom property.</summary>
    Public Function DeleteCustomPropertyValues(PropertyID As Integer) As Boolean
        Try
            Execute("DELETE FROM CustomComponentProperties WHERE PropertyID=@p0", PropertyID)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function DeleteCustomPropertyName(PropertyID As Integer) As Boolean
        Try
            Return Execute("DELETE FROM CustomProperties WHERE ID=@p0", PropertyID) > 0
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Deletes a component's predefined property values; True unless the delete fails.</summary>
    Public Function DeleteComponentProperties(ComponentID As Integer) As Boolean
        Try
            Execute("DELETE FROM ComponentProperties WHERE ComponentID=@p0", ComponentID)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Deletes a component's custom property values; True unless the delete fails.</summary>
    Public Function DeleteCustomComponentProperties(ComponentID As Integer) As Boolean
        Try
            Execute("DELETE FROM CustomComponentProperties WHERE ComponentID=@p0", ComponentID)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

#Region "Import from another library"
    ''' <summary>
    ''' Copies into this library the components of another SQLite library file (from the components table of the
    ''' current mode) whose name and part number it lacks, with their property values (matched by property name,
    ''' custom property names that are missing being added). Counts the source's records, those already here and those
    ''' added. False when the file can't be read.
    ''' </summary>
    Public Function ImportDBItems(DatabaseFile As String, ByRef TotalRecords As Integer, ByRef ExistingRecords As Integer, ByRef NewRecords As Integer) As Boolean
        TotalRecords = 0 : ExistingRecords = 0 : NewRecords = 0
        If Not File.Exists(DatabaseFile) Then Return False
        Dim table As String = ComponentTableName
        Try
            Using src As New SQLiteConnection("Data Source=" & DatabaseFile & ";Version=3;FailIfMissing=True")
                src.Open()
                Dim srcProps As Dictionary(Of Integer, String) = SourceNames(src, "Properties")
                Dim srcCustom As Dictionary(Of Integer, String) = SourceNames(src, "CustomProperties")
                Dim props As List(Of KeyValuePair(Of Integer, String)) = GetAllProperties()

                Using cmd As New SQLiteCommand("SELECT * FROM " & table & " ORDER BY ID", src)
                    Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                        While rdr.Read()
                            TotalRecords += 1
                            Dim id As Integer
                            If FindComponent(Text(rdr, "Name"), Text(rdr, "PartNumber"), "0", "0", id, 0, "", "") Then
                                ExistingRecords += 1
                                Continue While
                            End If
                            Dim values As New List(Of Object)
                            For Each col As String In ComponentColumns
                                values.Add(If(Column(rdr, col), ""))
                            Next
                            If Text(rdr, "DeviceClass") = "" Then values(values.Count - 1) = Text(rdr, "RefDesSeed")
                            Dim newId As Integer = InsertRow(table, values.ToArray, Text(rdr, "PLMID"))
                            If newId = 0 Then Continue While
                            NewRecords += 1
                            Dim oldId As Integer = CInt(Number(rdr, "ID"))
                            For Each pair In SourceValues(src, "ComponentProperties", oldId)
                                Dim name As String = Nothing
                                If Not srcProps.TryGetValue(pair.Key, name) Then Continue For
                                For Each p In props
                                    If p.Value = name Then SetValue("ComponentProperties", newId, p.Key, pair.Value)
                                Next
                            Next
                            For Each pair In SourceValues(src, "CustomComponentProperties", oldId)
                                Dim name As String = Nothing
                                If srcCustom.TryGetValue(pair.Key, name) Then SetValue("CustomComponentProperties", newId, AddNewCustomProperty(name), pair.Value)
                            Next
                        End While
                    End Using
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Function SourceNames(src As SQLiteConnection, TableName As String) As Dictionary(Of Integer, String)
        Dim names As New Dictionary(Of Integer, String)
        Try
            Using cmd As New SQLiteCommand("SELECT ID, Name FROM " & TableName, src)
                Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        names(CInt(Number(rdr, "ID"))) = Text(rdr, "Name")
                    End While
                End Using
            End Using
        Catch ex As SQLiteException
            ' An older library without this table has no such properties.
        End Try
        Return names
    End Function

    Private Shared Function SourceValues(src As SQLiteConnection, TableName As String, ComponentID As Integer) As List(Of KeyValuePair(Of Integer, String))
        Dim values As New List(Of KeyValuePair(Of Integer, String))
        Try
            Using cmd As New SQLiteCommand("SELECT PropertyID, Value FROM " & TableName & " WHERE ComponentID=@p0", src)
                cmd.Parameters.AddWithValue("@p0", ComponentID)
                Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        values.Add(New KeyValuePair(Of Integer, String)(CInt(Number(rdr, "PropertyID")), Text(rdr, "Value")))
                    End While
                End Using
            End Using
        Catch ex As SQLiteException
        End Try
        Return values
    End Function
#End Region

#Region "Document management vault"
    Private Function PDM() As IPdm
        If mPDM Is Nothing Then mPDM = New clsEnterprisePDMAPI()
        Return mPDM
    End Function

    ''' <summary>Logs in to the vault (an empty user name logs in as the Windows user); True when logged in.</summary>
    Public Function IsPDMConnected(UserName As String, Password As String, VaultName As String) As Boolean
        Try
            Return PDM().Connect(UserName, Password, VaultName)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With the vault in use, checks the file in (adding it when it lies in the vault and isn't there yet), kept
    ''' checked out when asked.
    ''' </summary>
    Public Function CheckInToPDM(FileName As String, KeepCheckedOut As Boolean, Optional RemoveLocalCopy As Boolean = False) As Boolean
        If Not clsOptions.Instance.UseEnterprisePDM Then Return False
        Try
            If Not PDM().Connect("", "", clsOptions.Instance.ENTVaultViewName) Then Return False
            Return PDM().CheckIn(FileName, KeepCheckedOut, RemoveLocalCopy)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' A library part missing on this machine is fetched from the vault when the vault is in use.
    Private Sub GetFromPDMIfMissing(FileName As String)
        If FileName = "" OrElse File.Exists(FileName) OrElse Not clsOptions.Instance.UseEnterprisePDM Then Exit Sub
        Try
            If PDM().Connect("", "", clsOptions.Instance.ENTVaultViewName) Then PDM().GetFile(FileName, PathOnly(FileName))
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
