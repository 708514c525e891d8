Imports belbeLor.DatabaseHelperFunctions

''' <summary>
''' The Idea for the database object data structures, is to extend the functionality to the more
''' traditional data structures by allowing easy functions for saving and retrieving objects of
''' the various classes.  
''' For basic objects the class should be extended from DatabaseBase.  This abstract class provides
''' Id for the record number/unique identified, and utility variables
''' </summary>
''' <remarks></remarks>
Public MustInherit Class DatabaseBase

    ''' <summary>
    ''' The unique database record number.  All database object records have a unique
    ''' number that is used to identify a particular object.  On read this contains the index of the record in 
    ''' the database.  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <DatabasePropertyAttribute(DatabaseHelperFunctions.AttType.Exclude)> _
    Public Property Id As Integer

    ''' <summary>
    ''' This function will retrieve the record from the database file and then store it in the object.
    ''' </summary>
    ''' <param name="Db">the database object to use</param>
    ''' <param name="WhereFieldsArr">The names of the fields that will be used as a where clause in the database
    '''  query.  This query is AND'ed together with everything else.  ex WhereFields = {"AccessNumber","Annotation"}
    ''' will create a query of {AccessNumber = [AccessNumber] AND Annotation = [Annotation]}</param>
    ''' <returns>True on success, false on failure.</returns>
    ''' <remarks></remarks>
    Public Overridable Function FromDatabase(Db As clsDatabase, WhereFieldsArr() As String) As Boolean
        If WhereFieldsArr Is Nothing Then Return False

        '---- Get the values for the fields we are going to use.
        Dim flds As New Fields
        For Each fname As String In WhereFieldsArr
            Dim val As Object
            val = ClassInfo.GetPropertyValue(Me, fname, Nothing)
            If Not val Is Nothing Then
                flds.Add(New Field(fname, val.GetType, val))
            End If
        Next

        If flds.Count = 0 Then Return False

        '--------- Perform the query
        If FromDatabase = False Then
            Dim sql As String
            sql = "SELECT * FROM " & TableName & " " & "WHERE " & flds.ToString("AND", Fields.ToStringTYPE.NamesAndValues, False)
            FromDatabase = Db.Helper.PropertiesFromSQL(sql, Me)
        End If

        If FromDatabase Then RaiseEvent RetrievedFromDatabase(Me)
        Return FromDatabase
    End Function

    ''' <summary>
    ''' This is called to place the current object into the database.  If this object has
    ''' already been stored, then it is updated with the new information.  If it has not been
    ''' previously stored, then it is added.  Adding involves a create record.
    ''' </summary>
    ''' <param name="Db">the database object to use</param>
    ''' <returns>-1 on success, 0 on failure.</returns>
    ''' <remarks></remarks>
    Public Overridable Function ToDatabase(Db As clsDatabase, Optional IndexField As String = "") As Integer
        Dim idFld As New Field("Id", GetType(Integer), Id)
        Dim flds As New Fields

        If IndexField <> "" And Id = 0 Then
            Dim fldval As Object
            fldval = ClassInfo.GetPropertyValue(Me, IndexField, Nothing)
            If Not fldval Is Nothing Then
                flds.Add(New Field(IndexField, fldval.GetType, fldval))
            End If
        Else
            flds.Add(idFld)
        End If

        Dim committed As Boolean
        committed = CBool(Db.Helper.PropertiesToDatabase(Db.CreateConnection("", False), Me, TableName, flds, True, 255, False, New DatabasePropertyAttribute(DatabaseHelperFunctions.AttType.Exclude), Nothing, True))
        If committed Then
            RaiseEvent CommitedToDatabase(Me)

        End If
        Return CInt(committed)

    End Function
    ''' <summary>
    ''' This is raised when the object Me is added or updated in the database
    ''' </summary>
    ''' <param name="sender">already casted to the class Me.</param>
    ''' <remarks></remarks>
    Public Event CommitedToDatabase(sender As Object)

    ''' <summary>
    ''' This is raised when the object is retrieved from the database
    ''' </summary>
    ''' <param name="sender">already casted to the class Me.</param>
    ''' <remarks></remarks>
    Public Event RetrievedFromDatabase(sender As Object)

    ''' <summary>
    ''' The table name associated with this entitiy.  In general this can be set to
    ''' the class name, and used in the code as described below.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property TableName As String

End Class

''' <summary>
''' The Idea for the database object data structures, is to extend the functionality to the more
''' traditional data structures by allowing easy functions for saving and retrieving objects of
''' the various classes.
''' This abstract class (from System.Collections.Generic) is extended to enable the easy linking to tables
''' in the database.  
''' </summary>
''' <remarks></remarks>
Public MustInherit Class DatabaseBaseCollection
    Inherits List(Of DatabaseBase)
    Implements IDatabaseBaseCollection
    ''' <summary>
    ''' Use this function instead of collection.Add to add an item to the collection and enable the
    ''' tracking of database events and handling of these.
    ''' </summary>
    ''' <param name="item">The Database object to add to the collection.</param>
    ''' <remarks></remarks>
    Public Sub AddWithHandler(item As DatabaseBase)
        Add(item)
        AddHandler item.CommitedToDatabase, AddressOf CommittedToDatabaseHandler
        AddHandler item.RetrievedFromDatabase, AddressOf RetrievedFromDatabaseHandler
    End Sub

    Private Sub CommittedToDatabaseHandler(sender As Object)
        RaiseEvent ItemCommitedToDatabase(sender, IndexOf(DirectCast(sender, DatabaseBase)))
    End Sub

    Private Sub RetrievedFromDatabaseHandler(sender As Object)
        RaiseEvent ItemRetrievedFromDatabase(sender, IndexOf(DirectCast(sender, DatabaseBase)))
    End Sub

    Public Event ItemCommitedToDatabase(sender As Object, index As Integer)

    ''' <summary>
    ''' This is triggered for us by the item in the collection that has been read.  Check the 
    ''' index for the location of the item in the collection
    ''' </summary>
    ''' <param name="sender">The item read from the database</param>
    ''' <param name="index">The index of the item in the collection</param>
    ''' <remarks></remarks>
    Public Event ItemRetrievedFromDatabase(sender As Object, index As Integer)

    Public MustOverride Function CreateObject() As DatabaseBase Implements IDatabaseBaseCollection.CreateObject

    Private curIndex As Integer

    Public Function FromDatabase(Db As clsDatabase, SQL As String) As Integer
        FromDatabase = CInt(Db.Helper.CollectionFromSQL(SQL, Me))
    End Function

    Public Function ToDatabase(Db As clsDatabase) As Integer
        curIndex = 0
        ToDatabase = -1
        For Each item As Object In Me
            If item.ToDatabase(Db) = 0 Then ToDatabase = 0
            curIndex += 1
        Next
    End Function

    Property TableName As String

End Class
