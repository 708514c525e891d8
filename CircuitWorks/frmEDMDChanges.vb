' Shows a review dialog for outgoing EDMD change and response messages in one of three formats
' (EDMD, EDMD3X, LORRELIO) before they are synchronised with the ECAD side. Each constructor
' stores the messages and their paired clsRevision objects. AddRevs then builds a tree with one
' tickable node per message and one child per board instance or, for LORRELIO, per board
' extrusion, each child with an editable note cell. Node tags (EDMDRevTag, EDMDChangeTag) link
' every node back to its message, change and instance. On OK, GetInfoFromForm walks the tree
' through ProcessNode, writes the notes into the changes, keeps the ticked changes through
' SetChanges and moves unticked instances into NewUDTRev for the caller to read.
Imports cwDPIHelper
Imports cwLanguage
Imports cwOPTDEF
Imports cwUDTDEF
Imports DevComponents

Public Class frmEDMDChanges
    ''' <summary>
    ''' Output for the caller: after OK it holds a copy of the revision that received the unticked
    ''' instances. It stays Nothing when ProcessUntickedInstances never gets a list.
    ''' </summary>
    Public NewUDTRev As clsRevision = Nothing

    ''' <summary>
    ''' Source of the tree icons loaded in TranslateForm; the resource names passed there are looked
    ''' up in this resource set.
    ''' </summary>
    Private rm As Resources.ResourceManager = New Resources.ResourceManager("CircuitWorks.ResImages", System.Reflection.Assembly.GetExecutingAssembly)
    ''' <summary>
    ''' Shared DPI helper that supplies the icon size and the scaled images.
    ''' </summary>
    Private objDPIHelper As clsCWDPIHelper = clsCWDPIHelper.Instance

    ''' <summary>
    ''' Only one of these three arrays is filled, by whichever constructor ran. GetInfoFromForm
    ''' takes the EDMD path when mEDMDRevs is set, and otherwise lets the partner option choose
    ''' between the other two.
    ''' </summary>
    Public mEDMDRevs() As EDMD.EDMDMain
    Public mEDMD3XRevs() As EDMD3X.EDMDMain
    Public mLORRELIORevs() As LORRELIO.EDMDMain
    ''' <summary>
    ''' Paired by index with the message array: element i belongs to message i, so it needs at least
    ''' as many entries as the messages.
    ''' </summary>
    Public mUDTRevs() As clsRevision

    ''' <summary>
    ''' Written by BeforeCheck and read by AfterCheck to turn the indeterminate step of a
    ''' three-state box into a plain toggle.
    ''' </summary>
    Private mPreviousCheckedState As CheckState

    ''' <summary>
    ''' Shared setup that every overload runs first, so the image list and translated texts exist
    ''' before AddRevs adds nodes.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Font and DPI scaling are set after InitializeComponent, so they override the designer
        ' values.
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        ' The language is set before TranslateForm so the langStr lookups return text in the
        ' chosen language.
        clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage
        TranslateForm()
        ' Runs after TranslateForm; it only widens the columns when the scale factor rounds above
        ' 1.
        ScaleForm()
    End Sub

    ''' <summary>
    ''' Builds the dialog for EDMD messages; udtRevs must pair with revs by index.
    ''' </summary>
    Sub New(ByVal revs() As EDMD.EDMDMain, ByVal udtRevs() As clsRevision, Optional ByVal ignoreBoardExtrusions As Boolean = False)
        Me.New
        mEDMDRevs = revs
        mUDTRevs = udtRevs
        ' AddRevs runs last, after the arrays are stored and Me.New has filled the image list it
        ' indexes into.
        AddRevs(revs, udtRevs)
    End Sub

    ''' <summary>
    ''' EDMD3X variant. Storing into mEDMD3XRevs leaves mEDMDRevs Nothing, which steers
    ''' GetInfoFromForm away from the EDMD path.
    ''' </summary>
    Sub New(ByVal revs3X() As EDMD3X.EDMDMain, ByVal udtRevs() As clsRevision, Optional ByVal ignoreBoardExtrusions As Boolean = False)
        Me.New
        mEDMD3XRevs = revs3X
        mUDTRevs = udtRevs
        AddRevs(revs3X, udtRevs)
    End Sub

    ''' <summary>
    ''' LORRELIO variant, and the only one whose AddRevs lists board extrusions, unless
    ''' ignoreBoardExtrusions is True.
    ''' </summary>
    Sub New(ByVal revs3X() As LORRELIO.EDMDMain, ByVal udtRevs() As clsRevision, Optional ByVal ignoreBoardExtrusions As Boolean = False)
        Me.New
        mLORRELIORevs = revs3X
        mUDTRevs = udtRevs
        AddRevs(revs3X, udtRevs, ignoreBoardExtrusions)
    End Sub

    ''' <summary>
    ''' Sets every caption from the language table and rebuilds ImageList1. AddRevs picks icons by
    ''' integer index, so the order of the Add calls is part of the contract: 0 marks a change
    ''' message, 1 a response message, 7 moved, 8 added, 9 removed, 10 rejected and 11 accepted.
    ''' </summary>
    Private Sub TranslateForm()
        Me.Text = clsLanguage.langStr(1345)

        Me.lblCaption.Text = clsLanguage.langStr(1362) 'Changes and responses were found and will be sent to the ECAD system. Please review below and add any notes to the ECAD user before synchronisation.

        Me.gbChanges.Text = clsLanguage.langStr(1365)

        Me.btnCancel.Text = clsLanguage.langStr(719)
        Me.btnOK.Text = clsLanguage.langStr(724)

        ' Column 0 holds the item name with its tick box, column 1 the note and column 2 the file
        ' name; AddRevs, ProcessNode and AfterCheck all rely on Cells(1) being the note.
        Me.tvChanges.Columns(0).Text = clsLanguage.langStr(1363)
        Me.tvChanges.Columns(1).Text = clsLanguage.langStr(1364)
        Me.tvChanges.Columns(2).Text = clsLanguage.langStr(1361)

        Me.ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ' Square icons at the size the DPI helper returns, so icon size follows the display
        ' scaling it reports.
        Me.ImageList1.ImageSize = New Size(objDPIHelper.GetImageSize(), objDPIHelper.GetImageSize())
        ' Cleared first so a repeated call doesn't append a second set and shift the indices that
        ' AddRevs uses.
        Me.ImageList1.Images.Clear()

        ' Each key is its own index written as text.
        Me.ImageList1.Images.Add("0", objDPIHelper.GetImageResource(rm, "Inbox2_new", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("1", objDPIHelper.GetImageResource(rm, "I_CWMailAccepted", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("2", objDPIHelper.GetImageResource(rm, "I_CWMailRejected", enumImageType.actAsMnu16x16))
        'These are the ones specific to Electronics Change Types
        Me.ImageList1.Images.Add("3", objDPIHelper.GetImageResource(rm, "I_CWChip", enumImageType.actAsMnu16x16)) 'Component change
        Me.ImageList1.Images.Add("4", objDPIHelper.GetImageResource(rm, "I_CWKeepout", enumImageType.actAsMnu16x16)) 'Keepout change
        Me.ImageList1.Images.Add("5", objDPIHelper.GetImageResource(rm, "I_CWPlatedHole", enumImageType.actAsMnu16x16)) 'Plated hole change
        Me.ImageList1.Images.Add("6", objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHole", enumImageType.actAsMnu16x16)) 'NPTH change
        Me.ImageList1.Images.Add("7", objDPIHelper.GetImageResource(rm, "I_CWMovedLarge", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("8", objDPIHelper.GetImageResource(rm, "I_CWAdd", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("9", objDPIHelper.GetImageResource(rm, "I_CWRemovedLarge", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("10", objDPIHelper.GetImageResource(rm, "I_CWRejectLarge", enumImageType.actAsMnu16x16))
        Me.ImageList1.Images.Add("11", objDPIHelper.GetImageResource(rm, "Accept_large", enumImageType.actAsMnu16x16))

    End Sub

    ''' <summary>
    ''' Builds one top-level node per EDMD message and, when the message carries changes, one child
    ''' per instance on the paired revision's first board. Node text is the MessageType; column 1
    ''' holds the editable note placeholder and column 2 the file name. Each Tag links its node to
    ''' the message (EDMDRevTag) or to a change and instance (EDMDChangeTag), which ProcessNode
    ''' later reads. The counts of responses and changes pick the caption once all nodes are added.
    ''' </summary>
    Private Sub AddRevs(ByVal revs() As EDMD.EDMDMain, ByVal udtRevs() As clsRevision)
        'Cycle through the revs. Usually 1 but may be more, and add them as a parent. If they have children, add them as children.
        Dim mainRev As EDMD.EDMDMain
        Dim udtRev As clsRevision
        Dim nodeDescription As String
        Dim newCell As DevComponents.AdvTree.Cell
        Dim numberOfResponses As Integer = 0
        Dim numberOfChanges As Integer = 0

        If Not revs Is Nothing Then
            Dim filename As String
            ' One pass per message. An empty array adds no nodes but still sets the caption, with
            ' no changes counted, to the responses-only text.
            For i = 0 To revs.Count - 1
                mainRev = revs(i)
                ' udtRevs is read at the same index, so it must not be shorter than revs.
                udtRev = udtRevs(i)
                Dim newNode As New DevComponents.AdvTree.Node(mainRev.MessageType)
                ' Set the correct response or change image.
                Select Case mainRev.MessageType
                    ' Only "Response" and "Change" are counted; any other type, such as "New",
                    ' gets the inbox icon but counts toward neither total.
                    Case "Response"
                        newNode.Image = Me.ImageList1.Images(1)
                        numberOfResponses += 1
                    Case "Change"
                        newNode.Image = Me.ImageList1.Images(0)
                        numberOfChanges += 1
                    Case Else
                        newNode.Image = Me.ImageList1.Images(0)
                End Select
                newNode.Cells(0).Editable = False
                ' Add the note that will be send with the mainRev.
                newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")
                ' The placeholder built from langStr(1366) marks a note the user has not typed.
                ' ProcessNode compares cells against the same string, so both places must build it
                ' identically.
                newCell.Editable = True
                newCell.Selectable = True
                newNode.Cells.Add(newCell)
                ' Add the relative filename.
                If mainRev.idzFileName <> "" Then
                    filename = System.IO.Path.GetFileName(mainRev.idzFileName)
                Else
                    filename = System.IO.Path.GetFileName(mainRev.fileName)
                    If EDMD.EDMDMain.AppendEDMDFiles Then
                        filename = System.IO.Path.GetFileName(EDMD.EDMDMain.GetFilenameFromOptions(mainRev.fileName))
                    End If
                End If
                ' The file name cell is read-only; only the note column can be edited.
                newCell = New DevComponents.AdvTree.Cell(filename)
                newCell.Editable = False
                newNode.Cells.Add(newCell)

                ' Parents get a three-state box so they can show a mix of ticked and unticked
                ' children. Everything starts ticked, so by default all items are sent.
                newNode.Cells(0).CheckBoxVisible = True
                newNode.Cells(0).CheckBoxThreeState = True
                newNode.Cells(0).Checked = True

                ' GetInfoFromForm gets back to the message and its revision through this tag.
                ' ProcessNode does not collect nodes whose tag is not an EDMDChangeTag.
                newNode.Tag = New EDMDRevTag(mainRev, udtRev)

                'Add the children if they exist.
                If Not mainRev.changes Is Nothing Then

                    ' Children come from the first board of the paired revision, not from the
                    ' message itself. Every instance in that list becomes a child, and its change
                    ' is looked up by the instance ID.
                    Dim instances() As clsInstance = udtRev.objECAD.Boards(0).GetAllInstances(False)

                    If Not instances Is Nothing Then
                        For Each inst In instances
                            ' Label fallback: reference designator first, then part number, then
                            ' the ID, so a part with neither shows its ID.
                            If inst.RefDes <> "" Then
                                nodeDescription = inst.RefDes
                            ElseIf inst.PartNumber <> "" Then
                                nodeDescription = inst.PartNumber
                            Else
                                nodeDescription = inst.ID
                            End If
                            Dim newChildNode As New DevComponents.AdvTree.Node(nodeDescription)
                            ' The flag is True for responses, which makes
                            ' EDMDChangeTag.SetDescription write the note to EDMDResponseNote
                            ' instead of EDMDChangeNote.
                            newChildNode.Tag = New EDMDChangeTag(mainRev.changes.FindAbstractChangeByIdentifier(inst.ID), inst, mainRev.MessageType = "Response")
                            newChildNode.Cells(0).Editable = False
                            newChildNode.Cells(0).CheckBoxVisible = True
                            ' Children are two-state; AfterCheck keeps the parent's three-state
                            ' box in step with them.
                            newChildNode.Cells(0).Checked = True

                            ' Each child gets its own placeholder note cell, so notes can differ
                            ' per instance.
                            newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")

                            newCell.Editable = True
                            newCell.Selectable = True

                            ' For changes the icon shows what happened to the instance; for
                            ' responses it shows whether the instance was accepted or rejected.
                            ' Other states leave the child without an icon.
                            If mainRev.MessageType = "Change" Then
                                Select Case inst.Changed
                                    Case clsInstance.InstanceChanged.Moved
                                        newChildNode.Image = Me.ImageList1.Images(7)
                                    Case clsInstance.InstanceChanged.Removed
                                        newChildNode.Image = Me.ImageList1.Images(9)
                                    Case clsInstance.InstanceChanged.Added
                                        newChildNode.Image = Me.ImageList1.Images(8)
                                    Case Else
                                        'Currently can't find an appropriate image for these...
                                End Select
                            Else
                                ' Statuses other than accepted and rejected leave the response
                                ' child without an icon.
                                Select Case inst.Status
                                    Case clsInstance.RevisionStatus.Accepted
                                        newChildNode.Image = Me.ImageList1.Images(11)
                                    Case clsInstance.RevisionStatus.Rejected
                                        newChildNode.Image = Me.ImageList1.Images(10)
                                End Select
                            End If

                            newChildNode.Cells.Add(newCell)
                            newNode.Nodes.Add(newChildNode)
                        Next
                    End If
                End If

                ' Added after its children are attached, so the node enters the tree complete.
                tvChanges.Nodes.Add(newNode)

            Next


            'If there are only responses, change the caption.
            If numberOfChanges = 0 Then
                ' numberOfChanges is tested first, so a list with neither changes nor responses,
                ' for example only "New" messages, also gets the responses-only caption. Example:
                ' two responses and no changes give 1374; one change and one response give 1362.
                lblCaption.Text = clsLanguage.langStr(1374) 'There are no changes to be posted. Please review below the responses to be sent and add any notes to the ECAD user before synchronisation.
            ElseIf numberOfResponses = 0 Then
                lblCaption.Text = clsLanguage.langStr(1373) 'There are no responses to be posted. Please review below the changes to be sent and add any notes to the ECAD user before synchronisation.
            Else
                lblCaption.Text = clsLanguage.langStr(1362)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Same as the EDMD overload but for EDMD3X messages. Overload resolution by type makes
    ''' EDMDRevTag and EDMDChangeTag store the message and change in their EDMD3X fields.
    ''' </summary>
    Private Sub AddRevs(ByVal revs3X() As EDMD3X.EDMDMain, ByVal udtRevs() As clsRevision)
        'Cycle through the revs. Usually 1 but may be more, and add them as a parent. If they have children, add them as children.
        Dim mainRev As EDMD3X.EDMDMain
        Dim udtRev As clsRevision
        Dim nodeDescription As String
        Dim newCell As DevComponents.AdvTree.Cell
        Dim numberOfResponses As Integer = 0
        Dim numberOfChanges As Integer = 0

        If Not revs3X Is Nothing Then
            Dim filename As String
            ' The loop and caption rules match the EDMD overload, with udtRevs indexed in step.
            For i = 0 To revs3X.Count - 1
                mainRev = revs3X(i)
                udtRev = udtRevs(i)
                Dim newNode As New DevComponents.AdvTree.Node(mainRev.MessageType)
                ' Set the correct response or change image.
                Select Case mainRev.MessageType
                    Case "Response"
                        newNode.Image = Me.ImageList1.Images(1)
                        numberOfResponses += 1
                    Case "Change"
                        newNode.Image = Me.ImageList1.Images(0)
                        numberOfChanges += 1
                    Case Else
                        newNode.Image = Me.ImageList1.Images(0)
                End Select
                newNode.Cells(0).Editable = False
                ' Add the note that will be send with the mainRev.
                newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")
                newCell.Editable = True
                newCell.Selectable = True
                newNode.Cells.Add(newCell)
                ' Add the relative filename.
                If mainRev.idzFileName <> "" Then
                    filename = System.IO.Path.GetFileName(mainRev.idzFileName)
                Else
                    filename = System.IO.Path.GetFileName(mainRev.fileName)
                    If EDMD.EDMDMain.AppendEDMDFiles Then
                        filename = System.IO.Path.GetFileName(EDMD.EDMDMain.GetFilenameFromOptions(mainRev.fileName))
                    End If
                End If
                newCell = New DevComponents.AdvTree.Cell(filename)
                newCell.Editable = False
                newNode.Cells.Add(newCell)

                newNode.Cells(0).CheckBoxVisible = True
                newNode.Cells(0).CheckBoxThreeState = True
                newNode.Cells(0).Checked = True

                ' The EDMD3X constructor is chosen by type, so GetInfoFromForm reads EDMD3XRev
                ' from this tag.
                newNode.Tag = New EDMDRevTag(mainRev, udtRev)

                If Not mainRev.changes Is Nothing Then


                    ' Children again come from the paired revision's first board; every listed
                    ' instance gets a child, including ones owned by the board itself.
                    Dim instances() As clsInstance = udtRev.objECAD.Boards(0).GetAllInstances(False)

                    If Not instances Is Nothing Then
                        For Each inst In instances
                            If inst.RefDes <> "" Then
                                nodeDescription = inst.RefDes
                            ElseIf inst.PartNumber <> "" Then
                                nodeDescription = inst.PartNumber
                            Else
                                nodeDescription = inst.ID
                            End If
                            Dim newChildNode As New DevComponents.AdvTree.Node(nodeDescription)
                            ' Resolves to the EDMD3X constructor of EDMDChangeTag, so the EDMD3X
                            ' ProcessNode reads EDMD3XChange.
                            newChildNode.Tag = New EDMDChangeTag(mainRev.changes.FindAbstractChangeByIdentifier(inst.ID), inst, mainRev.MessageType = "Response")
                            newChildNode.Cells(0).Editable = False
                            newChildNode.Cells(0).CheckBoxVisible = True
                            newChildNode.Cells(0).Checked = True

                            newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")

                            newCell.Editable = True
                            newCell.Selectable = True

                            If mainRev.MessageType = "Change" Then
                                Select Case inst.Changed
                                    Case clsInstance.InstanceChanged.Moved
                                        newChildNode.Image = Me.ImageList1.Images(7)
                                    Case clsInstance.InstanceChanged.Removed
                                        newChildNode.Image = Me.ImageList1.Images(9)
                                    Case clsInstance.InstanceChanged.Added
                                        newChildNode.Image = Me.ImageList1.Images(8)
                                    Case Else
                                        'Currently can't find an appropriate image for these...
                                End Select
                            Else
                                Select Case inst.Status
                                    Case clsInstance.RevisionStatus.Accepted
                                        newChildNode.Image = Me.ImageList1.Images(11)
                                    Case clsInstance.RevisionStatus.Rejected
                                        newChildNode.Image = Me.ImageList1.Images(10)
                                End Select
                            End If

                            newChildNode.Cells.Add(newCell)
                            newNode.Nodes.Add(newChildNode)
                        Next
                    End If
                End If

                tvChanges.Nodes.Add(newNode)

            Next

            'If there are only responses, change the caption.
            If numberOfChanges = 0 Then
                ' Same caption rule as the EDMD overload: no changes means the responses-only
                ' caption.
                lblCaption.Text = clsLanguage.langStr(1374) 'There are no changes to be posted. Please review below the responses to be sent and add any notes to the ECAD user before synchronisation.
            ElseIf numberOfResponses = 0 Then
                lblCaption.Text = clsLanguage.langStr(1373) 'There are no responses to be posted. Please review below the changes to be sent and add any notes to the ECAD user before synchronisation.
            Else
                lblCaption.Text = clsLanguage.langStr(1362)
            End If

        End If

    End Sub

    ''' <summary>
    ''' LORRELIO version of AddRevs. It differs from the other two in two ways. Instances whose
    ''' parent component is a board are left out of the instance children. Unless
    ''' ignoreBoardExtrusions is True, each extrusion of the first board's shape is added as a
    ''' further child.
    ''' </summary>
    Private Sub AddRevs(ByVal revs3X() As LORRELIO.EDMDMain, ByVal udtRevs() As clsRevision, ByVal ignoreBoardExtrusions As Boolean)
        'Cycle through the revs. Usually 1 but may be more, and add them as a parent. If they have children, add them as children.
        Dim mainRev As LORRELIO.EDMDMain
        Dim udtRev As clsRevision
        Dim nodeDescription As String
        Dim newCell As DevComponents.AdvTree.Cell
        Dim numberOfResponses As Integer = 0
        Dim numberOfChanges As Integer = 0

        If Not revs3X Is Nothing Then
            Dim filename As String
            ' udtRevs is read at index i here too.
            For i = 0 To revs3X.Count - 1
                mainRev = revs3X(i)
                udtRev = udtRevs(i)
                Dim newNode As New DevComponents.AdvTree.Node(mainRev.MessageType)
                ' Set the correct response or change image.
                Select Case mainRev.MessageType
                    Case "Response"
                        newNode.Image = Me.ImageList1.Images(1)
                        numberOfResponses += 1
                    Case "Change"
                        newNode.Image = Me.ImageList1.Images(0)
                        numberOfChanges += 1
                    Case Else
                        newNode.Image = Me.ImageList1.Images(0)
                End Select
                newNode.Cells(0).Editable = False
                ' Add the note that will be send with the mainRev.
                newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")
                newCell.Editable = True
                newCell.Selectable = True
                newNode.Cells.Add(newCell)
                ' Add the relative filename.
                If mainRev.idzFileName <> "" Then
                    filename = System.IO.Path.GetFileName(mainRev.idzFileName)
                Else
                    filename = System.IO.Path.GetFileName(mainRev.fileName)
                    If EDMD.EDMDMain.AppendEDMDFiles Then
                        filename = System.IO.Path.GetFileName(EDMD.EDMDMain.GetFilenameFromOptions(mainRev.fileName))
                    End If
                End If
                newCell = New DevComponents.AdvTree.Cell(filename)
                newCell.Editable = False
                newNode.Cells.Add(newCell)

                newNode.Cells(0).CheckBoxVisible = True
                newNode.Cells(0).CheckBoxThreeState = True
                newNode.Cells(0).Checked = True

                ' Stores the message in LORRELIORev, which the LORRELIO ProcessNode uses when it
                ' writes the header note.
                newNode.Tag = New EDMDRevTag(mainRev, udtRev)

                If Not mainRev.changes Is Nothing Then

                    Dim instances() As clsInstance = udtRev.objECAD.Boards(0).GetAllInstances(False)

                    If Not instances Is Nothing Then
                        For Each inst In instances
                            ' Instances without a parent component are kept; only those whose
                            ' parent is of type Board are skipped here.
                            If IsNothing(inst.parentComponent) OrElse Not inst.parentComponent.Type = clsBaseComponent.ComponentType.Board Then
                                If inst.RefDes <> "" Then
                                    nodeDescription = inst.RefDes
                                ElseIf inst.PartNumber <> "" Then
                                    nodeDescription = inst.PartNumber
                                Else
                                    nodeDescription = inst.ID
                                End If
                                Dim newChildNode As New DevComponents.AdvTree.Node(nodeDescription)
                                ' Matched to its abstract change by instance ID, as in the other
                                ' formats.
                                newChildNode.Tag = New EDMDChangeTag(mainRev.changes.FindAbstractChangeByIdentifier(inst.ID), inst, mainRev.MessageType = "Response")
                                newChildNode.Cells(0).Editable = False
                                newChildNode.Cells(0).CheckBoxVisible = True
                                newChildNode.Cells(0).Checked = True

                                newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")

                                newCell.Editable = True
                                newCell.Selectable = True

                                If mainRev.MessageType = "Change" Then

                                    Select Case inst.Changed
                                        Case clsInstance.InstanceChanged.Moved
                                            newChildNode.Image = Me.ImageList1.Images(7)
                                        Case clsInstance.InstanceChanged.Removed
                                            newChildNode.Image = Me.ImageList1.Images(9)
                                        Case clsInstance.InstanceChanged.Added
                                            newChildNode.Image = Me.ImageList1.Images(8)
                                        Case Else
                                            'Currently can't find an appropriate image for these...
                                    End Select
                                Else
                                    Select Case inst.Status
                                        Case clsInstance.RevisionStatus.Accepted
                                            newChildNode.Image = Me.ImageList1.Images(11)
                                        Case clsInstance.RevisionStatus.Rejected
                                            newChildNode.Image = Me.ImageList1.Images(10)
                                    End Select
                                End If

                                newChildNode.Cells.Add(newCell)
                                newNode.Nodes.Add(newChildNode)
                            End If
                        Next
                    End If

                    ' Extrusion children are added only when the caller allows them and the board
                    ' shape reports at least one extrusion.
                    If ignoreBoardExtrusions = False And udtRev.objECAD.Boards(0).Shape.nExtrusions > 0 Then
                        Dim iExtr As Integer = 0
                        For Each extrusion In udtRev.objECAD.Boards(0).Shape.Extrusions
                            ' iExtr counts from 1, so the first extrusion uses AbstractChanges(0).
                            iExtr += 1
                            nodeDescription = extrusion.Name
                            ' Falls back to the identifier when the extrusion has no name, so the
                            ' node never shows blank text.
                            If String.IsNullOrEmpty(nodeDescription) Then nodeDescription = extrusion.Identifier

                            Dim newChildNode As New DevComponents.AdvTree.Node(nodeDescription)

                            Dim partNumber As String
                            ' Responses take the assembly ID of the extrusion's single instance.
                            ' Changes build the value from "PCB" and the extrusion name from its
                            ' 14th character on.
                            If mainRev.MessageType = "Response" Then
                                partNumber = extrusion.SingleInstance.EDMDAssemblyID
                            Else
                                partNumber = "PCB" + Mid(extrusion.Name, 14)
                            End If

                            ' Pairing by position needs AbstractChanges to list the extrusion
                            ' changes in the same order as Shape.Extrusions.
                            newChildNode.Tag = New EDMDChangeTag(mainRev.changes.AbstractChanges(iExtr - 1), extrusion.SingleInstance, mainRev.MessageType = "Response")

                            newChildNode.Cells(0).Editable = False
                            newChildNode.Cells(0).CheckBoxVisible = True
                            ' Extrusion children start ticked like instance children, and
                            ' AfterCheck treats them the same way.
                            newChildNode.Cells(0).Checked = True

                            newCell = New DevComponents.AdvTree.Cell("<" & clsLanguage.langStr(1366) & ">")

                            newCell.Editable = True
                            newCell.Selectable = True

                            ' Unlike instance children, a Part change shows the moved icon, and a
                            ' Changed state is matched explicitly but gets no icon.
                            If mainRev.MessageType = "Change" Then

                                Select Case extrusion.SingleInstance.Changed
                                    Case clsInstance.InstanceChanged.Changed
                                        'Do nothing. The instance has already changed within the ECADFile
                                    Case clsInstance.InstanceChanged.Moved
                                        newChildNode.Image = Me.ImageList1.Images(7)
                                    Case clsInstance.InstanceChanged.Removed
                                        newChildNode.Image = Me.ImageList1.Images(9)
                                    Case clsInstance.InstanceChanged.Added
                                        newChildNode.Image = Me.ImageList1.Images(8)
                                    Case clsInstance.InstanceChanged.Part
                                        newChildNode.Image = Me.ImageList1.Images(7)
                                    Case Else
                                        'Currently can't find an appropriate image for these...
                                End Select
                            Else
                                ' Response icons come from the status of the extrusion's single
                                ' instance.
                                Select Case extrusion.SingleInstance.Status
                                    Case clsInstance.RevisionStatus.Accepted
                                        newChildNode.Image = Me.ImageList1.Images(11)
                                    Case clsInstance.RevisionStatus.Rejected
                                        newChildNode.Image = Me.ImageList1.Images(10)
                                End Select
                            End If

                            newChildNode.Cells.Add(newCell)
                            newNode.Nodes.Add(newChildNode)
                        Next
                    End If

                End If

                tvChanges.Nodes.Add(newNode)

            Next

            'If there are only responses, change the caption.
            If numberOfChanges = 0 Then
                lblCaption.Text = clsLanguage.langStr(1374) 'There are no changes to be posted. Please review below the responses to be sent and add any notes to the ECAD user before synchronisation.
            ElseIf numberOfResponses = 0 Then
                lblCaption.Text = clsLanguage.langStr(1373) 'There are no responses to be posted. Please review below the changes to be sent and add any notes to the ECAD user before synchronisation.
            Else
                lblCaption.Text = clsLanguage.langStr(1362)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the reviewed tree back into the messages and returns whether anything is to be sent.
    ''' For each top-level node it collects ticked changes and unticked instances with ProcessNode,
    ''' moves the unticked instances into NewUDTRev, then passes the ticked changes to the message's
    ''' SetChanges. processChanges is never reset inside the loop, so one message with changes, or
    ''' of type "New", makes the whole result True.
    ''' </summary>
    Private Function GetInfoFromForm() As Boolean

        Dim EDMDRev As EDMD.EDMDMain
        Dim EDMD3XRev As EDMD3X.EDMDMain
        Dim LORRELIORev As LORRELIO.EDMDMain
        Dim processChanges As Boolean
        Dim untickedInstances() As clsInstance = Nothing
        Dim tickedInstances() As clsInstance = Nothing
        Dim UDTRev As clsRevision = Nothing

        Dim changes() As EDMD.EDMDAbstractChange = Nothing
        Dim changes3X() As EDMD3X.EDMDAbstractChange = Nothing
        Dim changes3XC() As LORRELIO.EDMDAbstractChange = Nothing

        If Not Me.tvChanges.Nodes Is Nothing Then

            ' Each top-level node is one message; its children hold the individual changes.
            For Each revNode As AdvTree.Node In tvChanges.Nodes
                'Create the new changes if appropriate to PLM for the EDMD Object using various methods to find the instances and notes
                'Add the associated instances if they are to be updated (object gets these back from PLM already present) and create changes if they are new
                If Not IsNothing(mEDMDRevs) Then
                    ' ProcessNode fills changes and tickedInstances from ticked children and
                    ' untickedInstances from unticked ones, and writes any notes into the tags on
                    ' the way.
                    ProcessNode(revNode, changes, tickedInstances, untickedInstances)
                    ' When at least one child was ticked, the line below appends every abstract
                    ' change that no child tag references, compared by reference. Unlisted changes
                    ' are therefore sent whatever the user ticked. With nothing ticked, changes
                    ' stays Nothing.
                    EDMDRev = CType(revNode.Tag, EDMDRevTag).EDMDRev
                    ' The list shows the parts' changes only: the others (the board and its holes) are sent as they are.
                    If changes IsNot Nothing AndAlso EDMDRev.changes.AbstractChanges IsNot Nothing Then changes = changes.Concat(EDMDRev.changes.AbstractChanges.Cast(Of EDMD.EDMDAbstractChange)().Where(Function(c) Not revNode.Nodes.Cast(Of AdvTree.Node)().Any(Function(n) CType(n.Tag, EDMDChangeTag).EDMDChange Is c))).ToArray()
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                    ' The partner option, not the stored array, chooses between the EDMD3X and
                    ' LORRELIO paths, so it has to match the constructor that was used.
                    ProcessNode(revNode, changes3X, tickedInstances, untickedInstances)
                    EDMD3XRev = CType(revNode.Tag, EDMDRevTag).EDMD3XRev
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                    If clsOptions.Instance.UseParentChildAssociation Then
                        ' With parent-child association on, a change whose Change array has more
                        ' than one entry copies this node's note into the header description of
                        ' the first LORRELIO message. It then returns True at once, so ProcessNode
                        ' and SetChanges do not run for it.
                        For Each pchFile In mLORRELIORevs(0).changes.AbstractChanges
                            If pchFile.Change.Length > 1 Then 'Only parent child is ever more than 1 because of the file
                                'Get the assembly type and node
                                mLORRELIORevs(0).dataset.Header.Description = revNode.Nodes.ParentNode.Cells(1).Text
                                Return True
                            End If
                        Next
                    End If
                    ' Reached when parent-child association is off or no change has more than one
                    ' entry.
                    ProcessNode(revNode, changes3XC, tickedInstances, untickedInstances)
                    LORRELIORev = CType(revNode.Tag, EDMDRevTag).LORRELIORev
                End If

                ' Every top-level node carries an EDMDRevTag, so UDTRev is read the same way for
                ' all three formats.
                UDTRev = CType(revNode.Tag, EDMDRevTag).UDTRev

                'If there are any changes or the rev is new, process it else ignore this rev

                If Not IsNothing(mEDMDRevs) Then
                    ' A "New" message is processed even when no child was ticked.
                    If changes IsNot Nothing Or mEDMDRevs(0).MessageType = "New" Then
                        processChanges = True
                    End If
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                    If changes3X IsNot Nothing Or mEDMD3XRevs(0).MessageType = "New" Then
                        processChanges = True
                    End If
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                    If changes3XC IsNot Nothing Or mLORRELIORevs(0).MessageType = "New" Then
                        processChanges = True
                    End If
                End If
                ' If processing the changes make a new UDT Revision from the object and delete the unticked changes from the OBJECT revision
                If processChanges Then
                    'This is only used by Mentor at the moment but could be used by Cadence in time
                    ProcessUntickedInstances(untickedInstances, UDTRev)
                End If

                If Not IsNothing(mEDMDRevs) Then
                    ' SetChanges receives only the collected array, or Nothing when no child was
                    ' ticked.
                    EDMDRev.SetChanges(changes)
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "MENTOR" Then
                    EDMD3XRev.SetChanges(changes3X)
                ElseIf clsOptions.Instance.NewIDX3ECADPARTNER = "CADENCE" Then
                    LORRELIORev.SetChanges(changes3XC)
                End If

                ' Resetting here keeps the changes and unticked items collected for one rev from being
                ' passed to the next rev's SetChanges and ProcessUntickedInstances.
                changes = Nothing
                changes3X = Nothing
                changes3XC = Nothing
                untickedInstances = Nothing
            Next
        End If

        ' False means nothing was ticked and no message was new; btnOK_Click turns that into
        ' Cancel.
        Return processChanges
    End Function

    ''' <summary>
    ''' Moves every unticked instance from the original revision's first board to a copy, so the
    ''' original keeps only what is being sent and the copy holds what is held back. Nothing happens
    ''' when the list is Nothing. Each call replaces NewUDTRev, so with several messages only the
    ''' copy from the last one with unticked items remains.
    ''' </summary>
    Private Sub ProcessUntickedInstances(ByVal untickedInstances() As clsInstance, ByVal udtRev As clsRevision)
        If Not IsNothing(untickedInstances) Then
            NewUDTRev = udtRev.CopyOf(False)
            NewUDTRev.objECAD.Boards(0).ID = "" 'Ensuring that the root element is emptyed of ID as it is not looked at again
            For Each inst In untickedInstances
                NewUDTRev.objECAD.Boards(0).AddInstance(inst, True)
                udtRev.objECAD.Boards(0).RemoveInstanceFromBoard(inst)
            Next

            ' Set all revision status to unknown.
            NewUDTRev.SetRevisionStatus(clsRevision.RevisionStatus.Unknown, True, False)
            ' Both file paths on the copy are emptied, so it is not tied to the original's ECAD
            ' files.
            NewUDTRev.ECADFilePath = ""
            NewUDTRev.ECADLibraryFilePath = ""
        End If
    End Sub

    ''' <summary>
    ''' Walks a node depth-first, children before the node itself. For a node tagged with
    ''' EDMDChangeTag, it stores a typed note on the change and falls back to the parent's note when
    ''' the child has none. It then appends the change to changes or the instance to
    ''' untickedInstances, depending on the tick. The arrays are ByRef and grow by one per item from
    ''' Nothing.
    ''' </summary>
    Private Sub ProcessNode(ByVal nod As DevComponents.AdvTree.Node, ByRef changes() As EDMD.EDMDAbstractChange, ByRef tickedInstances() As clsInstance, ByRef untickedInstances() As clsInstance)

        Dim ECADChangeTag As EDMDChangeTag
        ' counter is the next free slot in changes and tickedInstances.
        Dim counter As Integer = 0
        Dim untickedInstcnt As Integer = 0

        If Not IsNothing(nod.Nodes) Then
            ' The recursion reaches any depth, though AddRevs builds only two levels.
            For Each child As DevComponents.AdvTree.Node In nod.Nodes
                ProcessNode(child, changes, tickedInstances, untickedInstances)
            Next
            If Not IsNothing(nod.Tag) Then
                ' An exact type test, so only EDMDChangeTag itself qualifies; top-level nodes with
                ' EDMDRevTag are not collected.
                If nod.Tag.GetType Is GetType(EDMDChangeTag) Then
                    ECADChangeTag = CType(nod.Tag, EDMDChangeTag)
                    If Not IsNothing(ECADChangeTag) Then
                        ' A cell still showing the placeholder counts as no note, so the
                        ' description is left as it was.
                        If nod.Cells(1).Text <> "<" & clsLanguage.langStr(1366) & ">" Then
                            ECADChangeTag.SetDescription((nod.Cells(1).Text))
                        End If
                        ' Example: the user types a note only on the parent. Each child still
                        ' showing the placeholder takes the parent's note, while a child with its
                        ' own note keeps it.
                        If ECADChangeTag.Description = "" And nod.Parent.Cells(1).Text <> "<" & clsLanguage.langStr(1366) & ">" Then 'Child change so use the parents msg
                            ECADChangeTag.SetDescription(nod.Parent.Cells(1).Text)
                        End If
                    End If

                    ' only add the checked changes.
                    If nod.Cells(0).Checked Then

                        If changes Is Nothing Then ' No previous changes.
                            counter = 0
                        Else
                            counter = changes.Length
                        End If
                        ' Sizing both arrays from changes.Length keeps changes and tickedInstances
                        ' the same length. For example, after three ticked children both hold
                        ' entries 0 to 2 in the same order.
                        Array.Resize(changes, counter + 1)
                        changes(counter) = ECADChangeTag.EDMDChange
                        Array.Resize(tickedInstances, counter + 1)
                        tickedInstances(counter) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    Else
                        If untickedInstances Is Nothing Then ' No previous changes.
                            untickedInstcnt = 0
                        Else
                            untickedInstcnt = untickedInstances.Length
                        End If
                        ' Unticked items have their own count, so this array grows independently
                        ' of the ticked ones.
                        Array.Resize(untickedInstances, untickedInstcnt + 1)
                        untickedInstances(untickedInstcnt) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' EDMD3X copy of the EDMD walk; the only difference is that it collects EDMD3XChange from each
    ''' tag.
    ''' </summary>
    Private Sub ProcessNode(ByVal nod As DevComponents.AdvTree.Node, ByRef changes() As EDMD3X.EDMDAbstractChange, ByRef tickedInstances() As clsInstance, ByRef untickedInstances() As clsInstance)
        Dim ECADChangeTag As EDMDChangeTag
        Dim counter As Integer = 0
        Dim untickedInstcnt As Integer = 0

        If Not IsNothing(nod.Nodes) Then
            For Each child As DevComponents.AdvTree.Node In nod.Nodes
                ProcessNode(child, changes, tickedInstances, untickedInstances)
            Next
            If Not IsNothing(nod.Tag) Then
                If nod.Tag.GetType Is GetType(EDMDChangeTag) Then
                    ECADChangeTag = CType(nod.Tag, EDMDChangeTag)
                    If Not IsNothing(ECADChangeTag) Then
                        If nod.Cells(1).Text <> "<" & clsLanguage.langStr(1366) & ">" Then
                            ECADChangeTag.SetDescription((nod.Cells(1).Text))
                        End If
                        If ECADChangeTag.Description = "" And nod.Parent.Cells(1).Text <> "<" & clsLanguage.langStr(1366) & ">" Then 'Child change so use the parents msg
                            ECADChangeTag.SetDescription(nod.Parent.Cells(1).Text)
                        End If
                    End If

                    If nod.Cells(0).Checked Then
                        ' only add the checked changes.
                        If changes Is Nothing Then
                            counter = 0 ' No previous changes.
                        Else
                            counter = changes.Length
                        End If
                        Array.Resize(changes, counter + 1)
                        changes(counter) = ECADChangeTag.EDMD3XChange
                        Array.Resize(tickedInstances, counter + 1)
                        tickedInstances(counter) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    Else
                        If untickedInstances Is Nothing Then
                            untickedInstcnt = 0 ' No previous changes.
                        Else
                            untickedInstcnt = untickedInstances.Length
                        End If
                        Array.Resize(untickedInstances, untickedInstcnt + 1)
                        untickedInstances(untickedInstcnt) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' LORRELIO walk. Before visiting the children of a node that has any, it copies that node's
    ''' note cell into the message header description, which needs the node to carry an EDMDRevTag.
    ''' Unlike the other two walks, children without a note do not take the parent's note.
    ''' </summary>
    Private Sub ProcessNode(ByVal nod As DevComponents.AdvTree.Node, ByRef changes() As LORRELIO.EDMDAbstractChange, ByRef tickedInstances() As clsInstance, ByRef untickedInstances() As clsInstance)

        Dim ECADChangeTag As EDMDChangeTag
        Dim counter As Integer = 0
        Dim untickedInstcnt As Integer = 0

        If Not IsNothing(nod.Nodes) Then
            If nod.Nodes.Count > 0 Then
                CType(nod.Tag, EDMDRevTag).LORRELIORev.dataset.Header.Description = nod.Nodes.ParentNode.Cells(1).Text
            End If
            For Each child As DevComponents.AdvTree.Node In nod.Nodes
                ProcessNode(child, changes, tickedInstances, untickedInstances)
            Next
            If Not IsNothing(nod.Tag) Then
                If nod.Tag.GetType Is GetType(EDMDChangeTag) Then
                    ECADChangeTag = CType(nod.Tag, EDMDChangeTag)
                    If Not IsNothing(ECADChangeTag) Then
                        If nod.Cells(1).Text <> "<" & clsLanguage.langStr(1366) & ">" Then
                            ECADChangeTag.SetDescription((nod.Cells(1).Text))
                        End If
                    End If

                    If nod.Cells(0).Checked Then
                        ' only add the checked changes.
                        If changes Is Nothing Then
                            counter = 0 ' No previous changes.
                        Else
                            counter = changes.Length
                        End If
                        Array.Resize(changes, counter + 1)
                        ' Takes LORRELIOChange, the field the LORRELIO AddRevs fills.
                        changes(counter) = ECADChangeTag.LORRELIOChange
                        Array.Resize(tickedInstances, counter + 1)
                        tickedInstances(counter) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    Else
                        If untickedInstances Is Nothing Then
                            untickedInstcnt = 0 ' No previous changes.
                        Else
                            untickedInstcnt = untickedInstances.Length
                        End If
                        Array.Resize(untickedInstances, untickedInstcnt + 1)
                        untickedInstances(untickedInstcnt) = CType(nod.Tag, EDMDChangeTag).UDTChangeInstance
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Widens the three columns by the whole-number DPI factor, AutoScaleDimensions.Width / 96
    ''' rounded by CInt. Example: 192 gives 2 and doubles each width; 120 gives 1.25, which rounds
    ''' to 1 and leaves the widths; 144 gives 1.5, which CInt rounds to the even 2.
    ''' </summary>
    Private Sub ScaleForm()
        If CInt(Me.AutoScaleDimensions.Width / 96) > 1 Then
            Me.colMessages.Width.Absolute = Me.colMessages.Width.Absolute * CInt(Me.AutoScaleDimensions.Width / 96)
            Me.colNotes.Width.Absolute = Me.colNotes.Width.Absolute * CInt(Me.AutoScaleDimensions.Width / 96)
            Me.colEDMDFilenames.Width.Absolute = Me.colEDMDFilenames.Width.Absolute * CInt(Me.AutoScaleDimensions.Width / 96)
        End If
    End Sub
    ''' <summary>
    ''' OK still closes with Cancel when GetInfoFromForm finds nothing to send, so the caller sees
    ''' Cancel in that case too.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'We now accept / decline changes within the form based on form check boxes (unticking them)
        If GetInfoFromForm() Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel skips GetInfoFromForm, so no message is given new changes and NewUDTRev is not set.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmEDMDChanges_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' The title-bar help button and F1 open the same help topic.
        swCADFunc.clsSWFunc.Instance.ShowCWHelp(Me, 462)
    End Sub

    Private Sub frmEDMDChanges_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        swCADFunc.clsSWFunc.Instance.ShowCWHelp(Me, 462)
    End Sub

    ''' <summary>
    ''' Runs only for checks that don't come from code, which keeps the child and parent updates
    ''' below from re-running this logic if they raise the event.
    ''' </summary>
    Private Sub tvChanges_AfterCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellEventArgs) Handles tvChanges.AfterCheck

        If Not e.Action = DevComponents.AdvTree.eTreeAction.Code Then
            'Don't allow note editing unless it is ticked
            If e.Cell.CheckState = CheckState.Indeterminate Then
                If Me.mPreviousCheckedState = CheckState.Checked Then
                    e.Cell.CheckState = CheckState.Unchecked
                Else
                    e.Cell.CheckState = CheckState.Checked
                End If
            End If
            ' The note cell is enabled only while the item is ticked: CBool of Unchecked (0) is
            ' False and of Checked (1) is True.
            e.Cell.Parent.Cells(1).Enabled = CBool(e.Cell.CheckState)
            'If this is a parent node, then set the status of the checkbox to all child nodes if the parent was checked
            If e.Cell.Parent.HasChildNodes Then
                For Each child As AdvTree.Node In e.Cell.Parent.Nodes
                    child.Cells(0).Checked = e.Cell.Checked
                    child.Cells(1).Enabled = e.Cell.Checked
                Next

            ElseIf e.Cell.Parent.Parent IsNot Nothing Then

                'Update parent node Status
                'Need to look for a mixture of ticked or unticked children
                Dim untickedNo As Boolean = False
                Dim tickedNo As Boolean = False

                ' Example: three siblings, two ticked and one not, set the parent to
                ' Indeterminate; all ticked sets Checked, and none ticked sets Unchecked.
                For Each child As AdvTree.Node In e.Cell.Parent.Parent.Nodes
                    If child.Cells(0).Checked Then
                        tickedNo = True
                    Else
                        untickedNo = True
                    End If
                Next

                If tickedNo And untickedNo Then
                    e.Cell.Parent.Parent.Cells(0).CheckState = CheckState.Indeterminate
                ElseIf tickedNo Then
                    e.Cell.Parent.Parent.Cells(0).CheckState = CheckState.Checked
                Else
                    e.Cell.Parent.Parent.Cells(0).CheckState = CheckState.Unchecked
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the state before the click, which AfterCheck needs to resolve an Indeterminate step.
    ''' </summary>
    Private Sub tvChanges_BeforeCheck(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeCellBeforeCheckEventArgs) Handles tvChanges.BeforeCheck
        Me.mPreviousCheckedState = e.Cell.CheckState
    End Sub

    ''' <summary>
    ''' Tag for a top-level node: the UDT revision plus one message field chosen by the constructor
    ''' overload; the other two message fields stay Nothing.
    ''' </summary>
    Public Class EDMDRevTag
        Public UDTRev As clsRevision
        Public EDMDRev As EDMD.EDMDMain
        Public EDMD3XRev As EDMD3X.EDMDMain
        Public LORRELIORev As LORRELIO.EDMDMain

        Public Sub New(ByVal EDMDRev As EDMD.EDMDMain, ByVal UDTRev As clsRevision)
            Me.UDTRev = UDTRev
            Me.EDMDRev = EDMDRev
        End Sub

        Public Sub New(ByVal EDMD3XRev As EDMD3X.EDMDMain, ByVal UDTRev As clsRevision)
            Me.UDTRev = UDTRev
            Me.EDMD3XRev = EDMD3XRev
        End Sub

        Public Sub New(ByVal LORRELIORev As LORRELIO.EDMDMain, ByVal UDTRev As clsRevision)
            Me.UDTRev = UDTRev
            Me.LORRELIORev = LORRELIORev
        End Sub
    End Class

    ''' <summary>
    ''' Tag for a child node that links an abstract change in one format to the instance it
    ''' concerns; only the change field matching the constructor's format is set.
    ''' </summary>
    Public Class EDMDChangeTag
        Public EDMDChange As EDMD.EDMDAbstractChange
        Public EDMD3XChange As EDMD3X.EDMDAbstractChange
        Public LORRELIOChange As LORRELIO.EDMDAbstractChange
        Public UDTChangeInstance As clsInstance
        ''' <summary>
        ''' Decides which note field on the instance SetDescription fills.
        ''' </summary>
        Private IsResponse As Boolean

        Public Sub New(ByVal EDMDChange As EDMD.EDMDAbstractChange, ByVal UDTChangeInstance As clsInstance, ByVal isResponse As Boolean)
            Me.EDMDChange = EDMDChange
            Me.UDTChangeInstance = UDTChangeInstance
            Me.IsResponse = isResponse
        End Sub
        Public Sub New(ByVal EDMD3XChange As EDMD3X.EDMDAbstractChange, ByVal UDTChangeInstance As clsInstance, ByVal isResponse As Boolean)
            Me.EDMD3XChange = EDMD3XChange
            Me.UDTChangeInstance = UDTChangeInstance
            Me.IsResponse = isResponse
        End Sub
        Public Sub New(ByVal LORRELIOChange As LORRELIO.EDMDAbstractChange, ByVal UDTChangeInstance As clsInstance, ByVal isResponse As Boolean)
            Me.LORRELIOChange = LORRELIOChange
            Me.UDTChangeInstance = UDTChangeInstance
            Me.IsResponse = isResponse
        End Sub

        ''' <summary>
        ''' Writes the note to the first change field that is set, checked in EDMD, EDMD3X, LORRELIO
        ''' order. It also writes the note to the instance, as its response note for responses and
        ''' as its change note otherwise. With no change and no instance it does nothing.
        ''' </summary>
        Public Sub SetDescription(ByVal desc As String)
            If Not EDMDChange Is Nothing Then
                EDMDChange.SetDescription(desc)
            ElseIf Not EDMD3XChange Is Nothing Then
                EDMD3XChange.SetDescription(desc)
            ElseIf Not LORRELIOChange Is Nothing Then
                LORRELIOChange.SetDescription(desc)
            End If
            If Not UDTChangeInstance Is Nothing Then
                If IsResponse Then
                    UDTChangeInstance.EDMDResponseNote = desc
                Else
                    UDTChangeInstance.EDMDChangeNote = desc
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reads back from the same change field SetDescription writes to. It returns an empty
        ''' string when none is set, which makes ProcessNode take the parent's note.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                If Not EDMDChange Is Nothing Then
                    Return EDMDChange.Description
                ElseIf Not EDMD3XChange Is Nothing Then
                    Return EDMD3XChange.Description
                ElseIf Not LORRELIOChange Is Nothing Then
                    Return LORRELIOChange.Description
                Else
                    Return ""
                End If
            End Get
        End Property
    End Class
End Class
