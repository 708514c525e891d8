Imports System.Reflection
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.SQLite

''' <summary>
''' Nested helpers that move object properties to and from database tables: reflection lookups,
''' column descriptors, SQL text builders, and a front end that reads rows into objects and writes
''' objects back as INSERT or UPDATE.
''' </summary>
Public Class DatabaseHelperFunctions
    ''' <summary>
    ''' Values carried by DatabasePropertyAttribute; HasAttribute compares them, so a filter for
    ''' Index does not match a property marked Exclude.
    ''' </summary>
    Public Enum AttType
        Exclude = 1 : Index = 2
    End Enum
    ''' <summary>
    ''' Marks properties for the Include and Exclude filters of GetProperties; it can only be placed
    ''' on properties, and inherited copies are not seen because HasAttribute reads attributes with
    ''' inherit set to False.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> Public Class DatabasePropertyAttribute
        Inherits Attribute
        Protected mAttType As AttType
        Public Sub New(ByVal atttype As AttType)
            Me.attType = atttype
        End Sub
        Public Property attType() As AttType
            Get
                Return mAttType
            End Get
            Set(ByVal Value As AttType)
                mAttType = Value
            End Set
        End Property
    End Class
    Public Class ClassInfo
        ''' <summary>
        ''' Index is passed straight to PropertyInfo.GetValue, so it is needed only for indexed
        ''' properties; an unknown property name yields Nothing rather than an error.
        ''' </summary>
        Public Shared Function GetPropertyValue(ByVal cls As Object, ByVal PropertyName As String, Optional ByVal Index() As Object = Nothing) As Object
            Dim prp As PropertyInfo = GetPropertyByName(cls, PropertyName)
            If Not prp Is Nothing Then Return prp.GetValue(cls, Index)
            Return Nothing
        End Function

        ''' <summary>
        ''' Matching is case-insensitive by comparing upper-cased names, and the first public
        ''' instance property that matches wins; a Nothing object returns Nothing before any
        ''' reflection is done.
        ''' </summary>
        Public Shared Function GetPropertyByName(ByVal cls As Object, ByVal PropertyName As String) As PropertyInfo
            If cls Is Nothing Then Return Nothing
            Dim t As BindingFlags = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            Dim Props As PropertyInfo() = cls.GetType.GetProperties(t)
            For Each p As PropertyInfo In Props
                If p.Name.ToUpper = PropertyName.ToUpper Then Return p
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Att is a sample attribute instance. A property matches when it carries an attribute of
        ''' exactly the same runtime type, and for DatabasePropertyAttribute the attType must also
        ''' be equal, e.g. a sample built with AttType.Index matches a property marked Index but not
        ''' one marked Exclude.
        ''' </summary>
        Public Shared Function HasAttribute(ByVal prp As PropertyInfo, ByVal Att As Object) As Boolean
            Dim Attrs() As Object = prp.GetCustomAttributes(False)
            If Not Attrs Is Nothing Then
                For Each a As Object In Attrs
                    If Att.GetType Is a.GetType AndAlso (Not TypeOf a Is DatabasePropertyAttribute OrElse CType(a, DatabasePropertyAttribute).attType = CType(Att, DatabasePropertyAttribute).attType) Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' With GetBase False only public properties declared on the object's own runtime class are
        ''' returned; inherited ones are skipped. IncludeAttribute takes precedence: when both
        ''' filters are given, ExcludeAttribute is ignored.
        ''' </summary>
        Public Shared Function GetProperties(ByVal cls As Object, ByVal GetBase As Boolean, Optional ByVal IncludeAttribute As Object = Nothing, Optional ByVal ExcludeAttribute As Object = Nothing) As PropertyInfo()
            Dim f As BindingFlags
            If GetBase Then
                f = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            Else
                f = Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public
            End If
            Dim Props As PropertyInfo() = cls.GetType.GetProperties(f)
            Dim OutList As New ArrayList
            ' With no filter the reflection array is returned as is, without copying through the
            ' list.
            If IncludeAttribute Is Nothing And ExcludeAttribute Is Nothing Then Return Props
            For Each prp As PropertyInfo In Props
                If IncludeAttribute IsNot Nothing Then
                    If HasAttribute(prp, IncludeAttribute) Then OutList.Add(prp)
                ElseIf ExcludeAttribute IsNot Nothing Then
                    If Not HasAttribute(prp, ExcludeAttribute) Then OutList.Add(prp)
                End If
            Next
            ' An empty array, not Nothing, is returned when the filter removes everything, so
            ' callers can loop over the result safely.
            If OutList.Count = 0 Then Return New PropertyInfo() {}
            Dim out(OutList.Count - 1) As PropertyInfo
            OutList.CopyTo(out)
            Return out

        End Function
        ''' <summary>
        ''' The runtime type is looked up by scanning the types of its own assembly, which contains
        ''' it, so a match is found there; Nothing is returned only if the scan finds no match.
        ''' </summary>
        Public Shared Function GetMembers(ByVal cls As Object, ByVal GetBase As Boolean) As MemberInfo()
            Dim f As BindingFlags
            If GetBase Then
                f = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            Else
                f = Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Instance
            End If
            Dim a As Assembly = Assembly.GetAssembly(cls.GetType)
            For Each t As Type In a.GetTypes
                If t Is cls.GetType Then Return t.GetMembers(f)
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Same lookup as GetMembers, returning events with the same binding flags chosen by
        ''' GetBase.
        ''' </summary>
        Public Shared Function GetEvents(ByVal cls As Object, ByVal GetBase As Boolean) As EventInfo()
            Dim f As BindingFlags
            If GetBase Then
                f = Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            Else
                f = Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Instance
            End If
            Dim a As Assembly = Assembly.GetAssembly(cls.GetType)
            For Each t As Type In a.GetTypes
                If t Is cls.GetType Then Return t.GetEvents(f)
            Next
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' Describes one column: its name, DbType, size for text columns and the value to write, and
    ''' can emit its own column definition for SQL Server or SQLite.
    ''' </summary>
    Public Class Field
        Private mName As String
        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property
        Private mType As DbType
        Public Property Type() As DbType
            Get
                Return mType
            End Get
            Set(ByVal Value As DbType)
                mType = Value
            End Set
        End Property
        Private mSize As Integer
        Public Property Size() As Integer
            Get
                Return mSize
            End Get
            Set(ByVal Value As Integer)
                mSize = Value
            End Set
        End Property
        Private mValue As Object
        Private mKey As Boolean
        ''' <summary>
        ''' Setting Value can change Type, so the inferred type overrides any Type set earlier.
        ''' </summary>
        Public Property Value() As Object
            Get
                Return mValue
            End Get
            Set(ByVal Value As Object)

                mValue = Value
                ' A string containing "/" is tried as a date; on success the stored value becomes
                ' a Date and Type becomes Date, and if the conversion throws the raw string is
                ' kept with Type String. A string without "/" leaves Type unchanged.
                If TypeOf Value Is String Then
                    Try
                        If CStr(Value).IndexOf("/") <> -1 Then
                            Dim d As Date = CDate(Value)
                            mValue = d
                            Type = DbType.Date
                        End If
                    Catch ex As Exception
                        mValue = Value
                        Type = DbType.String
                    End Try
                Else
                    ' Only DateTime, Integer and Boolean values change Type; other non-string
                    ' values such as Double keep whatever Type was already set.
                    If TypeOf Value Is DateTime Then
                        Type = DbType.Date
                    ElseIf TypeOf Value Is Integer Then
                        Type = DbType.Int32
                    ElseIf TypeOf Value Is Boolean Then
                        Type = DbType.Boolean
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Value is assigned after Type, so its inference can replace the given type; a Size of 0
        ''' becomes 255, the same default the other constructor uses.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Type As DbType, ByVal Size As Integer, Optional ByVal Value As Object = Nothing)
            Me.Name = Name
            Me.Type = Type
            Me.Size = Size
            Me.Value = Value
            If Me.Size = 0 Then Me.Size = 255
        End Sub
        ''' <summary>
        ''' The type is chosen from the upper-cased full .NET type name, falling back to the runtime
        ''' type of value and finally to String. Boolean maps to DbType.Binary, which both SQL
        ''' emitters render as a bit or boolean column; setting a Boolean value afterwards switches
        ''' Type to DbType.Boolean.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Typ As System.Type, Optional ByVal value As Object = Nothing)
            Select Case Typ.ToString.ToUpper
                Case "SYSTEM.STRING" : Me.Type = DbType.String
                Case "SYSTEM.DATETIME" : Me.Type = DbType.Date
                Case "SYSTEM.INT32" : Me.Type = DbType.Int32
                Case "SYSTEM.BOOLEAN" : Me.Type = DbType.Binary
                Case "SYSTEM.DOUBLE" : Me.Type = DbType.Double
                Case Else
                    If TypeOf value Is String Then
                        Me.Type = DbType.String
                    ElseIf TypeOf value Is Date Then
                        Me.Type = DbType.Date
                    ElseIf TypeOf value Is Integer Then
                        Me.Type = DbType.Int32
                    ElseIf TypeOf value Is Boolean Then
                        Me.Type = DbType.Binary
                    ElseIf TypeOf value Is Double Then
                        Me.Type = DbType.Double
                    Else
                        Me.Type = DbType.String
                    End If
            End Select
            Me.Name = Name
            Me.Value = value
            Me.Size = 255
        End Sub

        ''' <summary>
        ''' Type is copied before Value, so the Value setter on the target may replace the copied
        ''' Type, e.g. a String field whose value is "1/2/2020" arrives as Date.
        ''' </summary>
        Public Sub CopyTo(ByVal f As Field)
            f.Name = Name
            f.Size = Size
            f.Type = Type
            f.Value = Value
        End Sub

        ''' <summary>
        ''' Dispatch compares exact runtime types, so only these three connection classes are
        ''' handled; for any other connection, including a subclass of one of them, nothing runs and
        ''' the default False is returned.
        ''' </summary>
        Public Function ToDatabase(ByVal DB As Common.DbConnection, ByVal TableName As String) As Boolean
            If GetType(SqlConnection) Is DB.GetType Then
                Return ToDatabase(CType(DB, SqlConnection), TableName)
            ElseIf GetType(SQLiteConnection) Is DB.GetType Then
                Return ToDatabase(CType(DB, SQLiteConnection), TableName)
            ElseIf GetType(OleDbConnection) Is DB.GetType Then
                Return ToDatabase(CType(DB, OleDbConnection), TableName)
            End If
        End Function
        ''' <summary>
        ''' Builds one T-SQL batch: if the table is missing it is created with this single column,
        ''' otherwise the column is added only when SysColumns has no row for it under the table's
        ''' SysObjects entry. Name and table are doubled for quotes inside the string literals.
        ''' </summary>
        Public Function ToDatabase(ByVal DB As OleDbConnection, ByVal TableName As String) As Boolean
            Dim sql As String = " if NOT EXISTS (select * from dbo.sysobjects where id = object_id(N'[dbo]." & TableName.Replace("'", "''") & "') and OBJECTPROPERTY(id, N'IsUserTable') = 1)" & vbCr
            sql &= "BEGIN " & vbCr
            sql &= "CREATE TABLE " & TableName & "("
            sql &= ToSQLString() & ") ON [PRIMARY]" & vbCr
            sql &= "END" & vbCr
            sql &= "ELSE IF NOT EXISTS (SELECT NAME FROM SysColumns WHERE NAME='" & Me.Name.Replace("'", "''") & "' AND ID IN (SELECT ID FROM SysObjects WHERE NAME = '" & TableName.Replace("'", "''") & "')) ALTER TABLE [dbo]." & TableName & " ADD " & Me.ToSQLString()
            ' With a Nothing connection no command is created and the function returns False.
            If Not DB Is Nothing Then Return (New OleDbCommand(sql, DB).ExecuteNonQuery <> 0)
        End Function
        ''' <summary>
        ''' Unlike the SQL Server paths no CREATE TABLE is issued, so the table must already exist;
        ''' the column list is read from a full SELECT into a DataSet.
        ''' </summary>
        Public Function ToDatabase(ByVal DB As SQLiteConnection, ByVal TableName As String) As Boolean

            Dim sql As String
            Dim ColumnExists As Boolean = False
            sql = "Select * from " & TableName
            Dim ds As DataSet = New DataSet
            Using da As SQLiteDataAdapter = New SQLiteDataAdapter(sql, DB)
                da.Fill(ds, TableName)
                If Not IsNothing(ds.Tables(0).Columns) Then
                    If ds.Tables(0).Columns.Contains(Me.Name) Then ColumnExists = True
                End If
            End Using
            ' An existing column is reported as success without issuing any statement.
            If ColumnExists Then Return True
            ' The column is added as nullable so rows that already exist remain valid.
            sql = "ALTER TABLE [" & TableName & "] ADD COLUMN " & Me.ToSQLiteString() & " NULL"
            If Not DB Is Nothing Then
                Dim cmd As New SQLiteCommand(sql, DB)
                Try
                    Return cmd.ExecuteNonQuery <> 0
                Catch ex As Exception
                    Throw
                End Try
            End If
        End Function

        ''' <summary>
        ''' Same batch as the OleDb variant, except the table name is used without the [dbo]. prefix
        ''' in object_id and in ALTER TABLE.
        ''' </summary>
        Public Function ToDatabase(ByVal DB As SqlConnection, ByVal TableName As String) As Boolean
            Dim sql As String = " if NOT EXISTS (select * from sysobjects where id = object_id(N'" & TableName.Replace("'", "''") & "') and OBJECTPROPERTY(id, N'IsUserTable') = 1)" & vbCr
            sql &= "BEGIN " & vbCr
            sql &= "CREATE TABLE " & TableName & "("
            sql &= ToSQLString() & ") ON [PRIMARY]" & vbCr
            sql &= "END" & vbCr
            sql &= "ELSE IF NOT EXISTS (SELECT NAME FROM SysColumns WHERE NAME='" & Me.Name.Replace("'", "''") & "' AND ID IN (SELECT ID FROM SysObjects WHERE NAME = '" & TableName.Replace("'", "''") & "')) ALTER TABLE " & TableName & " ADD " & Me.ToSQLString()
            If Not DB Is Nothing Then Return (New SqlCommand(sql, DB).ExecuteNonQuery <> 0)
        End Function

        ''' <summary>
        ''' The name is bracketed with any ] doubled, e.g. "a]b" becomes "[a]]b]"; integer kinds
        ''' become INTEGER, Double becomes REAL, and every unlisted DbType falls back to TEXT.
        ''' </summary>
        Public Function ToSQLiteString() As String
            Dim Str As String = "[" & Name.Replace("]", "]]") & "]"
            Select Case Type
                Case DbType.Boolean, DbType.Binary : Str &= " BOOLEAN"
                Case DbType.Date, DbType.DateTime : Str &= " DATE"
                Case DbType.Int16, DbType.Int32, DbType.Int64 : Str &= " INTEGER"
                Case DbType.Double : Str &= " REAL"
                Case Else : Str &= " TEXT"
            End Select
            Return Str
        End Function
        ''' <summary>
        ''' Unlisted DbTypes become varchar of Size, e.g. a String field "Note" with Size 255 gives
        ''' "[Note] [varchar] (255)"; Boolean and Binary both become BIT.
        ''' </summary>
        Public Function ToSQLString() As String
            Dim Str As String = "[" & Name.Replace("]", "]]") & "]"
            Select Case Type
                Case DbType.Boolean, DbType.Binary : Str &= " [BIT]"
                Case DbType.Date, DbType.DateTime : Str &= " [datetime]"
                Case DbType.Int16, DbType.Int32, DbType.Int64 : Str &= " [int]"
                Case DbType.Double : Str &= " [Real]"
                Case Else : Str &= " [varchar] (" & Size.ToString & ")"
            End Select
            Return Str
        End Function
    End Class

    ''' <summary>
    ''' An ArrayList holding Field items; the loops cast each item to Field, so adding anything else
    ''' makes them throw.
    ''' </summary>
    Public Class Fields
        Inherits ArrayList

        ''' <summary>
        ''' Returns names or values in list order; Nothing is returned both for an empty list and
        ''' when any conversion throws, since the exception is swallowed.
        ''' </summary>
        Public Function ToStringArray(ByVal AsValues As Boolean) As String()
            Dim i As Integer
            Try
                If Count = 0 Then Return Nothing
                Dim out(Count - 1) As String

                For Each f As Field In Me
                    If AsValues Then
                        out(i) = CStr(f.Value())
                    Else
                        out(i) = f.Name
                    End If
                    i += 1
                Next
                Return out
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Selects the layout of ToString: bare names, bare values, or name=value pairs.
        ''' </summary>
        Enum ToStringTYPE
            Names = 0 : Values = 1 : NamesAndValues = 2
        End Enum

        ''' <summary>
        ''' Renders the fields as one SQL fragment. With delimiter AND or OR it builds a WHERE
        ''' condition joined by the keyword; otherwise it builds a delimited list of names, values
        ''' or name=value pairs for INSERT or UPDATE text.
        ''' </summary>
        Public Overloads Function ToString(ByVal delimiter As String, ByVal AsValues As ToStringTYPE, Optional ByVal DateAsString As Boolean = False) As String
            Dim Out As String = "", i As Integer
            Try
                If Count = 0 Then Return ""
                For Each f As Field In Me
                    Dim tp As DbType = f.Type
                    Dim Val As Object = f.Value
                    Dim Nm As String = "[" & f.Name.Replace("]", "]]") & "]"
                    i += 1
                    ' A missing or DBNull value becomes the unquoted literal NULL, and in an
                    ' AND/OR condition it is written as IS NULL instead of =NULL.
                    If f.Value Is Nothing Or f.Value Is DBNull.Value Then
                        tp = DbType.Object
                        Val = "NULL"
                        Nm = "[" & f.Name.Replace("]", "]]") & "]"
                    ElseIf TypeOf f.Value Is Boolean Then
                        ' Booleans are written as 1 or 0.
                        If f.Value = True Then Val = 1 Else Val = 0
                    ElseIf TypeOf f.Value Is Date Or TypeOf f.Value Is DateTime Then
                        ' Dates before 1900 are written as NULL. Otherwise, with DateAsString the
                        ' long date string is quoted; without it the value is the OLE Automation
                        ' serial minus 2, with a comma decimal separator turned into a period,
                        ' e.g. "45000,5" becomes "45000.5".
                        If CDate(Val).Year < 1900 Then
                            Val = "NULL"
                        ElseIf DateAsString Then
                            Val = CDate(Val).ToLongDateString
                        Else
                            Val = CDate(Val).ToOADate - 2
                            Val = CStr(Val).Replace(",", ".")
                        End If
                    ElseIf TypeOf f.Value Is String Then
                        ' Single quotes are doubled here; the next step sets the quote to ' for
                        ' strings without escaping again.
                        Val = CStr(Val).Replace("'", "''")
                    ElseIf TypeOf f.Value Is Double OrElse TypeOf f.Value Is Single OrElse TypeOf f.Value Is Decimal Then
                        ' Invariant culture keeps the decimal point a period whatever the current
                        ' culture.
                        Val = Convert.ToString(f.Value, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                    ' The quote comes from the DbType first, e.g. Int32 with value 5 gives "" and
                    ' renders [Qty]=5.
                    Dim q As String = SQLBuilder.GetQualifier(tp, DateAsString)
                    If TypeOf f.Value Is String Then
                        q = "'"
                    ElseIf Not (f.Value Is Nothing OrElse f.Value Is DBNull.Value) AndAlso (q <> "" OrElse Not IsNumericLiteral(f.Value)) Then
                        q = "'"
                        Val = CStr(Val).Replace("'", "''")
                    End If
                    If delimiter = "AND" Or delimiter = "OR" Then
                        If f.Value Is Nothing OrElse f.Value Is DBNull.Value Then
                            Out &= Nm & " IS NULL"
                        Else
                            Out &= Nm & "=" & q & Val & q
                        End If
                        ' The AND/OR separator is placed only between items, never after the last
                        ' one.
                        If i < Count Then
                            Out &= " " & delimiter & " "
                        End If
                    ElseIf AsValues = ToStringTYPE.Values Then
                        Out &= q & Val & q & delimiter
                    ElseIf AsValues = ToStringTYPE.Names Then
                        Out &= Nm & delimiter
                    Else
                        Out &= Nm & "=" & q & Val & q & delimiter
                    End If

                Next
                Out = Out.Trim(" ")
                ' Removes the trailing delimiter left by the list layouts, e.g. "[a],[b]," becomes
                ' "[a],[b]".
                Out = Out.TrimEnd(delimiter)
                Return Out.Trim(" ")
            Catch ex As Exception
                Throw
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Types whose rendered form may go into the SQL without quotes when their DbType does not
        ''' ask for a quote.
        ''' </summary>
        Private Shared Function IsNumericLiteral(ByVal v As Object) As Boolean
            Return TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte _
                OrElse TypeOf v Is SByte OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is ULong _
                OrElse TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal _
                OrElse TypeOf v Is Boolean OrElse TypeOf v Is Date
        End Function

        ''' <summary>
        ''' Removes only the first case-insensitive match; returning straight after Remove means the
        ''' enumeration never continues over the changed list.
        ''' </summary>
        Public Function RemoveAsString(ByVal FieldName As String) As Boolean
            For Each f As Field In Me
                If f.Name.ToUpper = FieldName.ToUpper Then
                    Me.Remove(f) : Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Each name removes at most one field, so duplicates with the same name need repeated
        ''' calls.
        ''' </summary>
        Public Function RemoveAsString(ByVal FieldNames() As String)
            For Each s As String In FieldNames
                RemoveAsString(s)
            Next
        End Function
        ''' <summary>
        ''' Removes from this list one field per name found in Flds, matching names
        ''' case-insensitively.
        ''' </summary>
        Public Sub RemoveByName(ByVal Flds As Fields)
            For Each f As Field In Flds
                RemoveAsString(f.Name)
            Next
        End Sub


        ''' <summary>
        ''' Case-insensitive lookup returning the first match, or Nothing when none matches.
        ''' </summary>
        Public Function GetByName(ByVal FieldName As String) As Field
            For Each f As Field In Me
                If f.Name.ToUpper = FieldName.ToUpper Then
                    Return f
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds new Field objects through the four-argument constructor, so a Size of 0 becomes
        ''' 255 and the Value setter may change the copied Type.
        ''' </summary>
        Public Function Copy()
            Dim out As New Fields, f As Field
            For Each fld As Field In Me
                f = New Field(fld.Name, fld.Type, fld.Size, fld.Value)
                out.Add(f)
            Next
            Return out
        End Function

        ''' <summary>
        ''' Appends to fs without clearing it; when fs is Nothing a new list is made, and because fs
        ''' is passed ByVal the caller only gets that new list through the return value.
        ''' </summary>
        Public Function CopyTo(ByVal fs As Fields)
            'make a copy of itself
            Dim f As Field
            If fs Is Nothing Then fs = New Fields
            For Each fld As Field In Me
                f = New Field(fld.Name, fld.Type, fld.Size, fld.Value)
                fs.Add(f)
            Next
            Return fs
        End Function
    End Class
#Region "SQL Stments"
    Public Class SQLBuilder
        'build sql statmnets for sql server
        Enum Operators As Integer
            [AND]
            [OR]
        End Enum
        ''' <summary>
        ''' Produces "INSERT INTO T ([a],[b]) VALUES ('x',2)" from one field list used twice; an
        ''' empty list yields "".
        ''' </summary>
        Public Shared Function BuildINSERT(ByVal [TableName] As String, ByVal [Flds] As Fields) As String

            Try
                If Flds.Count = 0 Then Return ""
                Return "INSERT INTO " & TableName & " (" & Flds.ToString(",", Fields.ToStringTYPE.Names) & ") VALUES (" & Flds.ToString(",", Fields.ToStringTYPE.Values) & ")"
            Catch ex As Exception
                Throw
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The operator is passed as the ToString delimiter so the WHERE part takes the AND/OR
        ''' path, e.g. "UPDATE T SET [a]='x',[b]=2 WHERE [id]=7". Either list being empty yields ""
        ''' instead of a statement.
        ''' </summary>
        Public Shared Function BuildUPDATE(ByVal [TableName] As String, ByVal [SetFlds] As Fields, ByVal [WhereFlds] As Fields, ByVal [operator] As Operators) As String
            Dim op As String = ""
            Select Case [operator]
                Case Operators.AND : op = "AND"
                Case Operators.OR : op = "OR"
            End Select
            If SetFlds.Count = 0 Or WhereFlds.Count = 0 Then Return ""
            Return "UPDATE " & TableName & " SET " & SetFlds.ToString(",", Fields.ToStringTYPE.NamesAndValues) & " WHERE " & WhereFlds.ToString(op, Fields.ToStringTYPE.NamesAndValues)
        End Function
        ''' <summary>
        ''' Strings always get a single quote and dates get one only when DateAsString is True; this
        ''' parameter defaults to True here, but Fields.ToString passes its own value, which
        ''' defaults to False.
        ''' </summary>
        Public Shared Function GetQualifier(ByVal MyDataType As DbType, Optional ByVal DateAsString As Boolean = True) As String
            'for building sql statements, return the qualifier
            Try
                Select Case MyDataType
                    Case DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength
                        Return "'"
                    Case DbType.Date, DbType.DateTime
                        If DateAsString Then Return "'" Else Return ""
                    Case Else
                        Return ""
                End Select
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
    End Class
#End Region
    ''' <summary>
    ''' Front end over a clsDatabase instance, which supplies the commands and readers used by the
    ''' methods below.
    ''' </summary>
    Public Class DatabaseHelper
        Private mDb As clsDatabase
        Public Property DbObj() As clsDatabase
            Get
                Return mDb
            End Get
            Set(ByVal Value As clsDatabase)
                mDb = Value
            End Set
        End Property
        Public Sub New(ByVal Db As clsDatabase)
            DbObj = Db
        End Sub

        ''' <summary>
        ''' Runs SELECT * with KeyInfo so the schema table flags the key columns, and turns each key
        ''' column into a Field typed from its DataType with no value. Nothing is returned when the
        ''' table has no key column, and the connection is left open.
        ''' </summary>
        Public Function GetIndexedFields(ByVal DB As Common.DbConnection, ByVal TableName As String) As Fields
            Dim Flds As Fields = Nothing, fN As String = ""
            If DB.State <> ConnectionState.Open Then DB.Open()

            Dim myCommand As Common.DbCommand = DbObj.CreateCommand("SELECT * FROM " & TableName, DB, Nothing)
            Dim myReader As Common.DbDataReader = Nothing
            Try
                myReader = myCommand.ExecuteReader(CommandBehavior.KeyInfo)
                Dim mySchemaTable As DataTable = myReader.GetSchemaTable

                ' Loop through the rows and columns of the schema table and write out properties. 

                For Each dr As DataRow In mySchemaTable.Rows
                    ' fN is set when the ColumnName cell is visited and used when the IsKey cell
                    ' is visited, so it relies on ColumnName preceding IsKey in the schema table's
                    ' column order.
                    For Each col As DataColumn In mySchemaTable.Columns
                        If col.ColumnName.ToUpper = "COLUMNNAME" Then fN = dr.Item(col).ToString
                        If col.ColumnName.ToUpper = "ISKEY" Then
                            If CBool(dr.Item(col)) = True Then
                                If Flds Is Nothing Then Flds = New Fields
                                Dim f As New Field(fN, CType(dr.Item("DataType"), System.Type), Nothing)
                                Flds.Add(f)
                            End If
                        End If
                    Next
                Next
                ' The reader is closed on the success path here and on the failure path in the
                ' Catch block, so it is not left open either way.
                If Not mySchemaTable Is Nothing Then mySchemaTable.Dispose() : myReader.Close()
                Return Flds
            Catch ex As Exception
                If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
                Throw
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Each row read becomes a new object from the collection's CreateObject, filled with
        ''' Readdr False because the While loop has already advanced the reader. False is returned
        ''' only when no reader could be created; an empty result still returns True.
        ''' </summary>
        Public Function CollectionFromSQL(ByVal Sql As String, ByRef clsCollection As DatabaseBaseCollection) As Boolean
            Dim dr As Common.DbDataReader = Me.DbObj.CreateReader(Sql)
            If dr Is Nothing Then Return False
            While dr.Read
                Dim Cls As Object = clsCollection.CreateObject
                Me.PropertiesFromDataReader(dr, Cls, False)
                clsCollection.AddWithHandler(Cls)
            End While
            dr.Close()
            Return True
        End Function
        ''' <summary>
        ''' Only the first row of the result is read; extra rows are ignored, and False is returned
        ''' when there is no row or no reader.
        ''' </summary>
        Public Function PropertiesFromSQL(ByVal Sql As String, ByRef cls As Object) As Boolean
            Dim dr As Common.DbDataReader = Me.DbObj.CreateReader(Sql)
            If dr Is Nothing Then Return False
            Dim b As Boolean = Me.PropertiesFromDataReader(dr, cls, True)
            dr.Close()
            Return b
        End Function

        ''' <summary>
        ''' Copies each result column into the same-named property, matched case-insensitively;
        ''' columns without a property are ignored. Integer and String properties are converted with
        ''' CInt and CStr, other types receive the raw value.
        ''' </summary>
        Public Function PropertiesFromDataReader(ByVal dr As Common.DbDataReader, ByRef cls As Object, Optional ByVal Readdr As Boolean = True) As Boolean
            'Import values from the reader to properties of "cls"
            If Readdr = True Then If dr.Read = False Then Return False

            For fldnr As Integer = 0 To dr.FieldCount - 1
                Dim prp As PropertyInfo = ClassInfo.GetPropertyByName(cls, dr.GetName(fldnr))
                If Not prp Is Nothing Then
                    ' DBNull leaves the property at its current value, yet the column still counts
                    ' as matched for the return value.
                    If dr.GetValue(fldnr) IsNot DBNull.Value Then
                        If prp.PropertyType Is GetType(Integer) Then prp.SetValue(cls, CInt(dr.GetValue(fldnr)), Nothing)
                        If prp.PropertyType Is GetType(String) Then prp.SetValue(cls, CStr(dr.GetValue(fldnr)), Nothing)
                        If prp.PropertyType IsNot GetType(Integer) And prp.PropertyType IsNot GetType(String) Then prp.SetValue(cls, dr.GetValue(fldnr), Nothing)
                    End If
                    ' The result is True once any column matches a property, and stays False when
                    ' no row was read or no column matched.
                    PropertiesFromDataReader = True
                End If
            Next
        End Function
        ''' <summary>
        ''' Writes one object as a table row: it gathers the declared public properties, optionally
        ''' adds missing columns, decides between INSERT and UPDATE with a COUNT(*) over the where
        ''' fields, runs the statement and returns the affected row count.
        ''' </summary>
        Public Function PropertiesToDatabase(ByVal DB As Common.DbConnection, ByVal cls As Object, ByVal TableName As String _
                                            , Optional ByVal WhereFields As Fields = Nothing _
                                            , Optional ByVal CreateColumn As Boolean = True _
                                            , Optional ByVal ColumnSize As Integer = 255 _
                                            , Optional ByVal GetIndxFields As Boolean = False _
                                            , Optional ByVal ExcludeAttribute As Object = Nothing _
                                            , Optional ByVal IncludeAttribute As Object = Nothing _
                                            , Optional ByVal update As Boolean = True) As Integer
            'Store the properties of a class in a db-table                                                                         
            'Fields are created IF necessary. (CreateColumn = True)                                                                          
            'WhereFields  can be passed, or automatically detected IF GetIndexted=True, otherwise insert is performed,so use whfieldsand getindexed flds                                                                                                                       

            If DB.State = ConnectionState.Closed Then DB.Open()

            'Determine the fields to be inserted/updated             
            Dim Props() As PropertyInfo = ClassInfo.GetProperties(cls, False, IncludeAttribute, ExcludeAttribute)
            ' One Field per property, built with its current value; ColumnSize is applied
            ' afterwards, replacing the default of 255.
            Dim SetFields As New Fields
            For Each prp As PropertyInfo In Props
                Dim f As New Field(prp.Name, prp.GetType, prp.GetValue(cls, Nothing))
                f.Size = ColumnSize
                If CreateColumn Then f.ToDatabase(DB, TableName)
                SetFields.Add(f)
            Next
            'Autodetect where fields if necessary:
            If WhereFields Is Nothing And GetIndxFields = True Then WhereFields = GetIndexedFields(DB, TableName)
            ' count stays 0 when there are no where fields, which leads to an INSERT.
            Dim count As Integer
            Dim sqll As String
            'Update where condition:
            If Not (WhereFields Is Nothing) AndAlso WhereFields.Count > 0 Then
                'fill in the whereflds with the properties of the clas
                For Each f As Field In WhereFields
                    ' Where fields without a value take the same-named property of cls, which
                    ' changes the Field objects the caller passed in.
                    If f.Value Is Nothing Then f.Value = ClassInfo.GetPropertyValue(cls, f.Name)
                Next
                sqll = "SELECT COUNT(*) FROM " & TableName & " WHERE " & WhereFields.ToString("AND", Fields.ToStringTYPE.NamesAndValues)
                Dim com As Common.DbCommand = DbObj.CreateCommand(sqll, DB, Nothing)
                count = com.ExecuteScalar
            End If
            'build the sql statements to insert / update      
            If count = 0 Then
                ' No matching row gives an INSERT; a match gives an UPDATE only when update is
                ' True, otherwise 0 is returned without writing.
                sqll = SQLBuilder.BuildINSERT(TableName, SetFields)
            ElseIf update Then
                sqll = SQLBuilder.BuildUPDATE(TableName, SetFields, WhereFields, SQLBuilder.Operators.AND)
            Else
                Return 0
            End If
            Dim comm As Common.DbCommand = DbObj.CreateCommand(sqll, DB, Nothing)
            'Perform the statement and close the connection
            Dim i As Integer
            ' The connection is closed after the statement whether it succeeds or fails, even if
            ' it was already open on entry; the rethrown error carries the SQL text and data
            ' source for diagnosis.
            Try
                i = comm.ExecuteNonQuery()
            Catch ex As Exception
                i = 0
                DB.Close()
                Throw New Exception(ex.Message & vbCrLf & "SQL: " & sqll & vbCrLf & "DB: " & DB.DataSource)
            End Try
            DB.Close()
            Return i
        End Function

    End Class
End Class
