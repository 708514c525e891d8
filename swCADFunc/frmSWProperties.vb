' Shows the properties of one selected board item in a tool window that sits over the host CAD
' window. The caller passes a two-letter node code, a 1-based item number and a 1-based instance
' number to ShowProperties. That method makes one of several stacked property controls visible,
' loads it from the latest revision and sets the title. The last selection is kept in fields so
' the Update button can write edits back and raise UpdatedForm. SuppressNotifications keeps field
' changes made during loading from enabling Update, and the window size is saved on close and
' restored on load.
Imports cwLanguage.clsLanguage
Imports cwUDTDEF

Public Class frmSWProperties
    ''' <summary>
    ''' Node code from the last ShowProperties call. btnUpdate_Click reads it to decide whether
    ''' there is anything to write back.
    ''' </summary>
    Private lNode As String
    ''' <summary>
    ''' Item number from the last ShowProperties call, 1-based. Zero means the group view for the
    ''' node type was shown instead of a single item.
    ''' </summary>
    Private lCptNoIn As Integer
    ''' <summary>
    ''' Instance number from the last ShowProperties call, 1-based. For node "CO", zero means the
    ''' component master rather than one of its instances.
    ''' </summary>
    Private lInstNoIN As Integer


#Region "Raise Events for Form"

    ''' <summary>
    ''' Raised after Update has written a component master or a component instance back. It carries
    ''' the same node, item and instance values that were last passed to ShowProperties.
    ''' </summary>
    Public Event UpdatedForm(ByVal NodeIn As String, ByVal CptNoIn As Integer, ByVal InstNoIn As Integer)
    ''' <summary>
    ''' Passes on a double-click in the group list with the values ctlGroup supplied, unchanged, so
    ''' a listener can pick that item.
    ''' </summary>
    Public Event SelectComponent(ByVal ObjectType As String, ByVal ComponentNo As Integer, ByVal InstanceNo As Integer)

#End Region


#Region "Make Form Window On Top of Solidworks Window"

    ''' <summary>
    ''' Owner-window index of the Win32 window-long API. Here it is only compared inside the managed
    ''' SetWindowLong below, which handles no other index.
    ''' </summary>
    Private Const GWL_HWNDPARENT As Integer = -8  ' WinAPI function constant
    ''' <summary>
    ''' Declared with Integer for both the window handle and the new value, so handles are truncated
    ''' to 32 bits through ToInt32. Only the owner (GWL_HWNDPARENT) of a form of this program is set,
    ''' to the form whose handle is given, or to none; the old owner's handle is returned.
    ''' </summary>
    Public Shared Function SetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
        ' Control.FromHandle resolves only handles of controls created in this process. Any other
        ' handle gives Nothing, and so does a control that isn't a Form.
        Dim objForm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        ' Returns 0 without changing anything when the handle is not a form of this program, or
        ' when an index other than the owner index is asked for.
        If objForm Is Nothing Or nIndex <> GWL_HWNDPARENT Then Return 0
        ' The old owner is read before it is replaced, so the previous owner can be reported to
        ' the caller.
        Dim objOldOwner As Form = objForm.Owner
        ' If the new value does not resolve to a Form, for example 0, TryCast yields Nothing and
        ' the form is left with no owner.
        objForm.Owner = TryCast(Control.FromHandle(New IntPtr(dwNewLong)), Form)
        ' Gives 0 when there was no previous owner. Otherwise it gives the old owner's handle cut
        ' to 32 bits, mirroring the Win32 return value.
        Return If(objOldOwner Is Nothing, 0, objOldOwner.Handle.ToInt32)
    End Function

#End Region


    ''' <summary>
    ''' True only while ShowProperties is loading a control. Loading fills the fields, and the
    ''' FieldChanged handlers check this flag so that filling them does not enable Update.
    ''' </summary>
    Private SuppressNotifications As Boolean = False


    ''' <summary>
    ''' Captions are translated first, then the saved size is applied, then the window is attached
    ''' to the host window.
    ''' </summary>
    Private Sub frmSWProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Multilingual support
        TranslateForm()

        ' A saved value of 0 means no size has been stored yet, so the designer size is kept. For
        ' example, a stored width of 640 sets Width to 640, while 0 leaves it unchanged. The
        ' values are stored unsigned and converted back with CInt.
        If My.Settings.frmWidth > 0 Then Me.Width = CInt(My.Settings.frmWidth)
        If My.Settings.frmHeight > 0 Then Me.Height = CInt(My.Settings.frmHeight)

        ' The owner is set after the size is applied. FormOnTop does nothing unless the form is
        ' already visible.
        FormOnTop(True)
    End Sub


    ''' <summary>
    ''' Translates only the two button captions. The window title depends on the selection, so
    ''' ShowProperties sets it from the language table on each call.
    ''' </summary>
    Private Sub TranslateForm()
        btnUpdate.Text = langStr(927)  '"&Update"
        btnClose.Text = langStr(928)  '"&Close"
    End Sub


#Region "Show Properties of Selected Item"

    ''' <summary>
    ''' Shows the first selected item of the revisions, or the file information when nothing is
    ''' selected.
    ''' </summary>
    Public Sub ShowProperties(ByRef objRevisions As clsECADRevisions)
        ' Only the first selected item is shown and any other selections are ignored. With nothing
        ' selected, node "ID" with zeros shows the file information.
        If objRevisions.nSelectedItems > 0 Then
            Dim objItem As clsSelectedItem = objRevisions.selectedItems(0)
            ShowProperties(objRevisions, objItem.nodeType, objItem.cptID, objItem.instID)
        Else
            ShowProperties(objRevisions, "ID", 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Every branch below follows the same pattern: pick one of the stacked controls, hide the
    ''' rest, load it and set the title. Item and instance numbers arrive 1-based and are reduced by
    ''' 1 before loading. For example, CptNoIn 3 with InstNoIn 2 loads component index 2, instance
    ''' index 1.
    ''' </summary>
    Public Sub ShowProperties(ByRef objRevisions As clsECADRevisions, ByVal NodeIn As String, ByVal CptNoIn As Integer, ByVal InstNoIn As Integer)

        ' A hidden form is shown first, so calling ShowProperties also brings the window up.
        If Not Me.Visible Then
            Me.Show()
        End If

        ' The selection is remembered before loading, so btnUpdate_Click later acts on what is
        ' displayed.
        lNode = NodeIn
        lCptNoIn = CptNoIn
        lInstNoIN = InstNoIn
        ' Each new selection starts with Update disabled. Only a field change made by the user
        ' after loading turns it back on.
        Me.btnUpdate.Enabled = False

        ' Set before any control is loaded and cleared after the Select Case. Every FieldChanged
        ' raised while the values are being filled in is therefore ignored.
        SuppressNotifications = True

        Dim bLoaded As Boolean


        ' Each case shows exactly one control. The If Not ... Visible test skips the hide and show
        ' steps when the right control is already showing, so repeated selections of the same kind
        ' only reload data. In most cases, an item number of 0 shows ctlGroup, which lists the
        ' items of that node type.
        Select Case NodeIn

            Case "ID"  ' File Info
                If Not Me.ctlFileInfo.Visible Then
                    Me.ctlPad.Visible = False
                    Me.ctlTrace.Visible = False
                    Me.ctlFilledArea.Visible = False
                    Me.ctlInstance.Visible = False
                    Me.ctlComponent.Visible = False
                    Me.ctlHole.Visible = False
                    Me.ctlOutline.Visible = False

                    Me.ctlFileInfo.Visible = True  ' Shared control is toggled Visible to TRUE

                    Me.ctlText.Visible = False
                    Me.ctlGroup.Visible = False
                    Me.ctlBoard.Visible = False
                End If

                ' File information is loaded from the whole revisions object, not just its latest
                ' revision, and the item numbers are not used.
                bLoaded = Me.ctlFileInfo.LoadUDT(objRevisions, 2)

                MyBase.Text = langStr(157)  '"CircuitWorks Board Properties"


            Case "BO"  ' Board
                If Not Me.ctlBoard.Visible Then
                    Me.ctlPad.Visible = False
                    Me.ctlTrace.Visible = False
                    Me.ctlFilledArea.Visible = False
                    Me.ctlInstance.Visible = False
                    Me.ctlComponent.Visible = False
                    Me.ctlHole.Visible = False
                    Me.ctlOutline.Visible = False
                    Me.ctlFileInfo.Visible = False
                    Me.ctlText.Visible = False
                    Me.ctlGroup.Visible = False

                    Me.ctlBoard.Visible = True  ' Shared control is toggled Visible to TRUE
                End If

                ' The board view loads from the latest revision and ignores the item and instance
                ' numbers.
                bLoaded = Me.ctlBoard.LoadObjECAD(objRevisions.latest, False, 2)

                MyBase.Text = langStr(158)  '"CircuitWorks Board Properties"


            Case "CO"  ' Component and Instance Master
                ' Three-way choice for components. Item 0 gives the group list, instance 0 gives
                ' the component master, and anything else gives one placed instance.
                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    ' The group control receives the node code itself, so it can list the items of
                    ' that type.
                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                    MyBase.Text = langStr(161)  '"CircuitWorks Component Instance Properties"

                ElseIf InstNoIn = 0 Then  ' => Component Master selected
                    If Not Me.ctlComponent.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False

                        Me.ctlComponent.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Component master: only the zero-based component index is passed, for example
                    ' CptNoIn 1 loads index 0.
                    bLoaded = Me.ctlComponent.LoadUDT(objRevisions.latest, CptNoIn - 1, False, 2)

                    MyBase.Text = langStr(160)  '"CircuitWorks Component Master Properties"

                Else  ' => Component Instance selected
                    If Not Me.ctlInstance.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False

                        Me.ctlInstance.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Instance view needs both indexes. For example, CptNoIn 2 with InstNoIn 4
                    ' loads component index 1, instance index 3.
                    bLoaded = Me.ctlInstance.LoadObjECAD(objRevisions.latest, CptNoIn - 1, InstNoIn - 1, False, False, 2)

                    MyBase.Text = langStr(161)  '"CircuitWorks Component Instance Properties"

                End If


            ' Unlike "CO", the title for holes and every later node type is set once before the
            ' group/item choice. The group view and the single item therefore share the same
            ' title.
            Case "NH"  ' Non-plated Hole
                MyBase.Text = langStr(162)  '"CircuitWorks Non-plated Hole Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Non Plated Hole selected
                    If Not Me.ctlHole.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False

                        Me.ctlHole.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' ctlHole is shared by non-plated and plated holes. The two calls differ only
                    ' in the third argument: False here, True in the plated-hole case.
                    bLoaded = Me.ctlHole.LoadUDT(objRevisions.latest, CptNoIn - 1, False, 2)

                End If


            Case "PH"  ' Plated Hole
                MyBase.Text = langStr(163)  '"CircuitWorks Plated Hole Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Plated Hole selected
                    If Not Me.ctlHole.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False

                        Me.ctlHole.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Same control and index as the non-plated case, with True as the third
                    ' argument.
                    bLoaded = Me.ctlHole.LoadUDT(objRevisions.latest, CptNoIn - 1, True, 2)

                End If


            Case "CK"  ' Component Keepout
                MyBase.Text = langStr(164)  '"CircuitWorks Component Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Component Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' ctlOutline serves every keepout and outline node. The ComponentType value
                    ' passed here tells it which kind of outline the index refers to.
                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtKeepOut, CptNoIn - 1, 2)

                End If


            Case "RK"  ' Route Keepout                
                MyBase.Text = langStr(165)  '"CircuitWorks Route Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Route Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtRouteKeepOut, CptNoIn - 1, 2)

                End If


            Case "VK"  ' Via Keepout
                MyBase.Text = langStr(166)  '"CircuitWorks Via Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Via Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtViaKeepOut, CptNoIn - 1, 2)

                End If


            ' The title index used here is also reused by the placement, height and silkscreen
            ' keepout case below.
            Case "TK"  ' Trace Keepout
                MyBase.Text = langStr(167)  '"CircuitWorks Test Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Trace Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.TraceKeepOut, CptNoIn - 1, 2)

                End If


            ' The title uses the same text index as Trace Keepout.
            Case "PK", "HK", "SK"  ' Placement Keepout and Height keepout
                ' Three node codes share this case, the title index and ctlOutline. Only the
                ' ComponentType passed in the item branch differs.
                MyBase.Text = langStr(167)

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Test Point, Silkscreen or Hole Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' The nested If maps the node code to a ComponentType. "PK" gives
                    ' TestPointKeepOut, "SK" gives SilkKeepOut, and the remaining code, "HK",
                    ' gives HoleKeepOut.
                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, If(NodeIn = "PK", clsBaseComponent.ComponentType.TestPointKeepOut, If(NodeIn = "SK", clsBaseComponent.ComponentType.SilkKeepOut, clsBaseComponent.ComponentType.HoleKeepOut)), CptNoIn - 1, 2)

                End If


            Case "CI"  ' Component Insertion Keepout
                MyBase.Text = langStr(168)  '"CircuitWorks Component Insertion Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Component Insertion Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Same outline control, with the component insertion keepout type.
                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtComponentInsertionKeepOut, CptNoIn - 1, 2)

                End If


            Case "RI"  ' Route Insertion Keepout
                MyBase.Text = langStr(169)  '"CircuitWorks Route Insertion Keepout Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Route Insertion Keepout selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Same outline control, with the route insertion keepout type.
                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtRouteInsertionKeepOut, CptNoIn - 1, 2)

                End If


            Case "OO"  ' Outside Outline
                MyBase.Text = langStr(170)  '"CircuitWorks Board Outside Outline Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Outside Outline selected
                    If Not Me.ctlOutline.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False

                        Me.ctlOutline.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' The board's outside outline is loaded as a tdtRigidOutside outline through
                    ' the same shared control.
                    bLoaded = Me.ctlOutline.LoadUDT(objRevisions.latest, clsBaseComponent.ComponentType.tdtRigidOutside, CptNoIn - 1, 2)

                End If


            Case "TR"  ' Trace
                MyBase.Text = langStr(171)  '"CircuitWorks Trace Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Trace selected
                    If Not Me.ctlTrace.Visible Then
                        Me.ctlPad.Visible = False

                        Me.ctlTrace.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Traces have their own control and take only the zero-based index.
                    bLoaded = Me.ctlTrace.LoadUDT(objRevisions.latest, CptNoIn - 1, 2)

                End If


            Case "FA"  ' Filled Area (CircuitTrace)
                MyBase.Text = langStr(172)  '"CircuitWorks Filled Area Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Filled Area selected
                    If Not Me.ctlFilledArea.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False

                        Me.ctlFilledArea.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Filled areas have their own control, loaded by zero-based index like traces.
                    bLoaded = Me.ctlFilledArea.LoadUDT(objRevisions.latest, CptNoIn - 1, 2)

                End If

            Case "PD"  ' Pad
                MyBase.Text = langStr(173)  '"CircuitWorks Pad Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Pad selected

                    If Not Me.ctlPad.Visible Then
                        Me.ctlPad.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False
                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Pads are loaded by zero-based index into ctlPad.
                    bLoaded = Me.ctlPad.LoadUDT(objRevisions.latest, CptNoIn - 1, 2)

                End If


            Case "NN"  ' Silkscreen Annotation
                MyBase.Text = langStr(174)  '"CircuitWorks Board Annotation Properties"

                If CptNoIn = 0 Then  ' => Group selected
                    If Not Me.ctlGroup.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False
                        Me.ctlText.Visible = False

                        Me.ctlGroup.Visible = True  ' Shared control is toggled Visible to TRUE
                        Me.ctlBoard.Visible = False
                    End If

                    bLoaded = Me.ctlGroup.LoadObjECAD(objRevisions.latest, NodeIn, False)

                Else  ' => Silkscreen Annotation selected
                    If Not Me.ctlText.Visible Then
                        Me.ctlPad.Visible = False
                        Me.ctlTrace.Visible = False
                        Me.ctlFilledArea.Visible = False
                        Me.ctlInstance.Visible = False
                        Me.ctlComponent.Visible = False
                        Me.ctlHole.Visible = False
                        Me.ctlOutline.Visible = False
                        Me.ctlFileInfo.Visible = False

                        Me.ctlText.Visible = True  ' Shared control is toggled Visible to TRUE

                        Me.ctlGroup.Visible = False
                        Me.ctlBoard.Visible = False
                    End If

                    ' Silkscreen annotations are shown in ctlText by zero-based index.
                    bLoaded = Me.ctlText.LoadUDT(objRevisions.latest, CptNoIn - 1, 2)

                End If


            ' An unknown node code only writes a debug line. The previously shown control and
            ' title stay on screen, but the fields above already hold the new selection and Update
            ' stays disabled.
            Case Else
                Debug.Print("***************** MISSING NODE = " & NodeIn)

        End Select

        ' Cleared only after all loading is done. From here on, edits in ctlInstance or
        ' ctlComponent enable Update.
        SuppressNotifications = False

    End Sub

#End Region


#Region "Close and Update Buttons"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' Closing raises FormClosed, which stores the current size for the next Load.
        Me.Close()

    End Sub


    ''' <summary>
    ''' Only component masters and instances can be written back. For every other node code, this
    ''' handler does nothing. This matches the FieldChanged handlers, since only ctlInstance and
    ''' ctlComponent can enable the button.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click

        Select Case lNode

            Case "CO"
                ' Item 0 is the group view, which has nothing to write back. The button is still
                ' disabled below.
                If lCptNoIn > 0 Then
                    If lInstNoIN = 0 Then
                        ' Writes the master's edited fields back, then tells listeners which
                        ' selection changed.
                        Me.ctlComponent.UpdateObjECAD()
                        RaiseEvent UpdatedForm(lNode, lCptNoIn, lInstNoIN)
                    Else
                        ' Writes the edited fields of the instance back, passing True, then raises
                        ' the same event with the instance number.
                        Me.ctlInstance.UpdateObjECAD(True)
                        RaiseEvent UpdatedForm(lNode, lCptNoIn, lInstNoIN)
                    End If
                End If
                ' Disabled after every "CO" update, so a second click needs a new edit first.
                Me.btnUpdate.Enabled = False

        End Select

    End Sub

#End Region


    Private Sub ctlGroup_DoubleClickComponent(ByVal ObjectType As String, ByVal ComponentNo As Integer, ByVal InstanceNo As Integer) Handles ctlGroup.DoubleClickComponent

        ' Listeners decide what to do with the double-clicked item. The form itself does not
        ' change its display here.
        RaiseEvent SelectComponent(ObjectType, ComponentNo, InstanceNo)

    End Sub


#Region "Form Attributes"

    ''' <summary>
    ''' Does nothing while the form is hidden. When visible, True gives the form the host window's
    ''' handle as owner, and False passes 0, which clears the owner.
    ''' </summary>
    Private Sub FormOnTop(ByVal OnTop As Boolean)

        If Me.Visible Then
            If OnTop Then
                ' The handle comes from the shared clsSWFunc instance and goes through the managed
                ' SetWindowLong above as the new owner.
                SetWindowLong(Me.Handle.ToInt32, GWL_HWNDPARENT, swCADFunc.clsSWFunc.Instance().GetWindowHandle())
                Me.ShowInTaskbar = True  ' could set to false to hide form in Win Taskbar  
            Else
                ' Passing 0 makes FromHandle return Nothing, so the owner is set to Nothing.
                SetWindowLong(Me.Handle.ToInt32, GWL_HWNDPARENT, 0)
            End If
        End If

    End Sub


    ''' <summary>
    ''' The size is saved as unsigned values. Load treats a stored 0 as no saved size.
    ''' </summary>
    Private Sub frmSWProperties_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        My.Settings.frmWidth = CUInt(Me.Width)
        My.Settings.frmHeight = CUInt(Me.Height)

    End Sub

#End Region


#Region "Field Changed"

    Private Sub ctlInstance_FieldChanged() Handles ctlInstance.FieldChanged

        ' Edits made while ShowProperties is loading are ignored. After that, any change to an
        ' instance field enables Update.
        If Not SuppressNotifications Then
            Me.btnUpdate.Enabled = True
        End If

    End Sub

    Private Sub ctlComponent_FieldChanged() Handles ctlComponent.FieldChanged

        ' Same rule for the component master control. These two controls are the only ones that
        ' can enable Update.
        If Not SuppressNotifications Then
            Me.btnUpdate.Enabled = True
        End If
    End Sub


#End Region


End Class
