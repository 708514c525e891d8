Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished

''' <summary>
''' Handler of the annotation page (clsPMPageAnnotate): the host calls it when a control changes
''' or a button is pressed. The control IDs are those clsPMPageAnnotate gives its controls.
''' </summary>
Public Class PMPageHandler
    Implements PropertyManagerPage2Handler9

    Dim iSwApp As SldWorks
    Dim userAddin As SwAddin

    Public Sub Init(sw As SldWorks, addin As SwAddin)
        iSwApp = sw
        userAddin = addin
    End Sub

    Public Sub OnOptionCheck(ByVal Id As Integer) Implements PropertyManagerPage2Handler9.OnOptionCheck
        Select Case Id
            Case 4 To 6 'primary label
                userAddin.PrimaryAnno = CByte(Id - 4)
            Case 7 To 9 'secondary label
                userAddin.SecondaryAnno = CByte(Id - 6)
            Case 10, 11 'top or bottom
                userAddin.AnnotateTop = (Id = 10)
        End Select
    End Sub

    Public Sub OnGroupCheck(ByVal Id As Integer, ByVal Status As Boolean) Implements PropertyManagerPage2Handler9.OnGroupCheck
        If Id = 1 Then userAddin.UseSecondary = Status
    End Sub

    Public Sub OnComboboxSelectionChanged(ByVal Id As Integer, ByVal Item As Integer) Implements PropertyManagerPage2Handler9.OnComboboxSelectionChanged
        If Id = 12 Then userAddin.Delimiter = CByte(Item)
    End Sub

    Public Sub OnButtonPress(ByVal Id As Integer) Implements PropertyManagerPage2Handler9.OnButtonPress
        Select Case Id
            Case 13 'annotate
                userAddin.AnnotateAssembly(userAddin.PrimaryAnno, If(userAddin.UseSecondary, userAddin.SecondaryAnno, 0), userAddin.Delimiter, userAddin.AnnotateTop)
            Case 14 'delete
                userAddin.DeleteAnnotations()
        End Select
    End Sub

    Public Sub OnClose(ByVal Reason As Integer) Implements PropertyManagerPage2Handler9.OnClose
        If Reason = 2 Then userAddin.CancelAnnotations() 'cancelled
    End Sub

End Class
