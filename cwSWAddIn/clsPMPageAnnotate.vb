' Builds and fills a SolidWorks PropertyManager page for annotation settings: a primary annotation
' choice, an optional secondary annotation with a delimiter, top or bottom placement, and two
' standalone buttons. Init stores the SolidWorks application and add-in, sets the UI language,
' then runs CreatePage and AddControls, so it must complete before Show is called. CreatePage
' creates the page with OK and Cancel and routes its events to a PMPageHandler, and AddControls
' adds the groups and controls under fixed integer IDs. Show copies the add-in's current settings
' into those controls and then displays the page, with every control held in fields shared by
' these methods.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Public Class clsPMPageAnnotate

    Dim iSwApp As SldWorks
    Dim userAddin As SwAddin
    ''' <summary>
    ''' Created in CreatePage and passed to CreatePropertyManagerPage as the page's event handler.
    ''' </summary>
    Dim objHandler As PMPageHandler
    Dim ppage As PropertyManagerPage2
    Dim group1 As PropertyManagerPageGroup
    Dim group2 As PropertyManagerPageGroup
    Dim group3 As PropertyManagerPageGroup
    Dim checkbox1 As PropertyManagerPageCheckbox
    Dim option1 As PropertyManagerPageOption
    Dim option2 As PropertyManagerPageOption
    Dim option3 As PropertyManagerPageOption
    Dim option4 As PropertyManagerPageOption
    Dim option5 As PropertyManagerPageOption
    Dim option6 As PropertyManagerPageOption
    Dim option7 As PropertyManagerPageOption
    Dim option8 As PropertyManagerPageOption
    Dim button1 As PropertyManagerPageButton
    Dim button2 As PropertyManagerPageButton
    Dim combo1 As PropertyManagerPageCombobox

    ''' <summary>
    ''' IDs passed to AddGroupBox and AddControl; each value is distinct, so page callbacks that
    ''' report a control ID can tell every control apart.
    ''' </summary>
    Dim group1ID As Integer = 0
    Dim group2ID As Integer = 1
    Dim group3ID As Integer = 2
    Dim checkbox1ID As Integer = 3
    Dim option1ID As Integer = 4
    Dim option2ID As Integer = 5
    Dim option3ID As Integer = 6
    Dim option4ID As Integer = 7
    Dim option5ID As Integer = 8
    Dim option6ID As Integer = 9
    Dim option7ID As Integer = 10
    Dim option8ID As Integer = 11
    Dim combo1ID As Integer = 12
    ''' <summary>
    ''' option9ID and option10ID are used for button1 and button2, not for option controls.
    ''' </summary>
    Dim option9ID As Integer = 13
    Dim option10ID As Integer = 14

    Public Sub Init(sw As SldWorks, addin As SwAddin)

        '*********************************************************
        ' MUST BE CALLED BEFORE SHOWING THE FORM TO ENSURE 
        ' CORRECT DISPLAY OF SOLIDWORKS DATA.
        '*********************************************************

        iSwApp = sw
        userAddin = addin
        ' The language must be set before CreatePage and AddControls, because every caption and
        ' tooltip is read through langStr when the control is created.
        cwLanguage.clsLanguage.CurrentLanguage = cwOPTDEF.clsOptions.Instance.CurrentLanguage
        ' CreatePage has to come first, since AddControls adds everything to the ppage it creates.
        CreatePage()
        AddControls()

    End Sub

    Public Sub Show()

        '*********************************************************
        ' MUST BE CALLED TO SHOW THE PAGE
        ' WILL CALL EVENTS AS PARAMETERS ARE CHANGED ON THE PAGE
        '*********************************************************

        'Set the Annotation Options on the UI

        Select Case userAddin.PrimaryAnno
            ' PrimaryAnno 1 checks option2 and 2 checks option3, while 0 or any other value falls
            ' to Case Else and checks option1. For example, PrimaryAnno = 2 leaves only option3
            ' checked.
            Case 1  'Component Name
                option1.Checked = False
                option2.Checked = True
                option3.Checked = False
            Case 2  'Board Name
                option1.Checked = False
                option2.Checked = False
                option3.Checked = True
            Case Else  'ECAD Designator
                option1.Checked = True
                option2.Checked = False
                option3.Checked = False
        End Select

        'Secondary Annotation Controls
        group2.Checked = userAddin.UseSecondary
        ' Checked and Expanded follow the same flag, so the secondary group opens only when
        ' secondary annotation is in use.
        group2.Expanded = userAddin.UseSecondary

        ' SecondaryAnno 1 checks option4 and 2 checks option5. Both 3 and any unrecognized value
        ' check option6, so a value of 0 also shows option6 selected.
        Select Case userAddin.SecondaryAnno
            Case 1  ' Add Num to above
                option4.Checked = True
                option5.Checked = False
                option6.Checked = False
            Case 2  'Use Delimiter
                option4.Checked = False
                option5.Checked = True
                option6.Checked = False
            Case 3  'Add Num as new line
                option4.Checked = False
                option5.Checked = False
                option6.Checked = True
            Case Else
                option4.Checked = False
                option5.Checked = False
                option6.Checked = True
        End Select

        'Delimiter 
        combo1.CurrentSelection = userAddin.Delimiter

        'Annotate Components on Top or Bottom
        If userAddin.AnnotateTop = True Then
            ' AnnotateTop True selects option7 and False selects option8, so exactly one placement
            ' option is checked when the page opens.
            option7.Checked = True
            option8.Checked = False
        Else
            option7.Checked = False
            option8.Checked = True
        End If

        'Show the page
        ppage.Show()

    End Sub

    Public Sub CreatePage()

        '*********************************************************
        ' SHOULD ONLY BE CALLED ONCE BY INIT CODE STREAM
        '*********************************************************

        Dim options As Integer

        ' A new handler is built on each call and given the same application and add-in references
        ' as this page.
        objHandler = New PMPageHandler
        objHandler.Init(iSwApp, userAddin)

        ' Adding the two enum flags combines them into one options value, giving the page both OK
        ' and Cancel buttons.
        options = swPropertyManagerPageOptions_e.swPropertyManagerOptions_CancelButton +
                  swPropertyManagerPageOptions_e.swPropertyManagerOptions_OkayButton

        ' The page title comes from langStr(487), and objHandler receives the page's events.
        ppage = iSwApp.CreatePropertyManagerPage(cwLanguage.clsLanguage.langStr(487), options, objHandler, Nothing)

    End Sub

    Public Sub AddControls()

        ' These four locals are reassigned before each AddGroupBox or AddControl call, so each
        ' control uses only the values set just above it.
        Dim Caption As String
        Dim Style As Integer
        Dim ControlType As Integer
        Dim controlOptions As Integer

        'Create All Groups
        'Add Controls to Groups
        'Set Control Attributes

        'GROUP 1
        'Add an expanded group box
        Caption = cwLanguage.clsLanguage.langStr(920)
        ' Group 1 is created visible and already expanded.
        Style = swAddGroupBoxOptions_e.swGroupBoxOptions_Visible + swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded

        group1 = ppage.AddGroupBox(group1ID, Caption, Style)

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        ' The same localized string is used for both the caption and the tooltip.
        option1 = group1.AddControl(option1ID, ControlType, cwLanguage.clsLanguage.langStr(926), Style, controlOptions, cwLanguage.clsLanguage.langStr(926))
        ' Marking option1 as first in group starts a radio set, so option1 to option3 exclude one
        ' another but not the options in the later groups.
        option1.Style = swPropertyManagerPageOptionStyle_e.swOptionFirstInGroup

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option2 = group1.AddControl(option2ID, ControlType, cwLanguage.clsLanguage.langStr(807), Style, controlOptions, cwLanguage.clsLanguage.langStr(807))

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option3 = group1.AddControl(option3ID, ControlType, cwLanguage.clsLanguage.langStr(286), Style, controlOptions, cwLanguage.clsLanguage.langStr(286))

        ' Secondary Annotation

        ' GROUP 2
        'Add a checkable group box
        Caption = cwLanguage.clsLanguage.langStr(921)
        ' Group 2 gets a checkbox in its header and no Expanded flag; Show sets its Checked and
        ' Expanded state from UseSecondary.
        Style = swAddGroupBoxOptions_e.swGroupBoxOptions_Checkbox + swAddGroupBoxOptions_e.swGroupBoxOptions_Visible

        group2 = ppage.AddGroupBox(group2ID, Caption, Style)

        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option4 = group2.AddControl(option4ID, ControlType, cwLanguage.clsLanguage.langStr(926), Style, controlOptions, cwLanguage.clsLanguage.langStr(926))
        ' option4 starts the second radio set, covering option4 to option6 inside the checkable
        ' group.
        option4.Style = swPropertyManagerPageOptionStyle_e.swOptionFirstInGroup

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option5 = group2.AddControl(option5ID, ControlType, cwLanguage.clsLanguage.langStr(807), Style, controlOptions, cwLanguage.clsLanguage.langStr(807))

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option6 = group2.AddControl(option6ID, ControlType, cwLanguage.clsLanguage.langStr(286), Style, controlOptions, cwLanguage.clsLanguage.langStr(286))

        'Combobox
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Combobox
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        ' The combobox shares group 2 with option4 to option6.
        combo1 = group2.AddControl(combo1ID, ControlType, cwLanguage.clsLanguage.langStr(922), Style, controlOptions, cwLanguage.clsLanguage.langStr(922))

        ' If the combobox was not created, filling the list is skipped rather than calling methods
        ' on Nothing.
        If Not combo1 Is Nothing Then
            ' Populate the combobox with item string
            Dim longstring(6) As String
            ' The index of each entry is the value Show writes from userAddin.Delimiter into
            ' CurrentSelection. For example, 1 selects "-", 3 selects "()", and 0 and 6 select the
            ' two localized entries.
            longstring(0) = cwLanguage.clsLanguage.langStr(1007)
            longstring(1) = "-"
            longstring(2) = "_"
            longstring(3) = "()"
            longstring(4) = "[]"
            longstring(5) = ","
            longstring(6) = cwLanguage.clsLanguage.langStr(1029)

            ' Height 100 applies to the combobox's drop-down list.
            combo1.Height = 100
            combo1.Style = swPropMgrPageComboBoxStyle_e.swPropMgrPageComboBoxStyle_AvoidSelectionText
            ' If using the swPropertyManagerPageControlType_e.swControlType_Icons
            ' style then use SetComboboxIcons property and call this method before
            ' using the AddItems method
            combo1.AddItems(longstring)
        End If


        'GROUP 3
        'Add an expanded group box
        Caption = cwLanguage.clsLanguage.langStr(438)
        Style = swAddGroupBoxOptions_e.swGroupBoxOptions_Visible + swAddGroupBoxOptions_e.swGroupBoxOptions_Expanded

        group3 = ppage.AddGroupBox(group3ID, Caption, Style)

        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        ' Here the tooltip comes from langStr(1097), a different string from the caption
        ' langStr(409); option8 below follows the same pattern.
        option7 = group3.AddControl(option7ID, ControlType, cwLanguage.clsLanguage.langStr(409), Style, controlOptions, cwLanguage.clsLanguage.langStr(1097))
        ' option7 starts the third radio set, so the top and bottom choices exclude only each
        ' other.
        option7.Style = swPropertyManagerPageOptionStyle_e.swOptionFirstInGroup

        'Choice Group
        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_LeftEdge
        ControlType = swPropertyManagerPageControlType_e.swControlType_Option
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        option8 = group3.AddControl(option8ID, ControlType, cwLanguage.clsLanguage.langStr(412), Style, controlOptions, cwLanguage.clsLanguage.langStr(1098))

        ' BUTTONS WITHOUT GROUP BOX

        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        ControlType = swPropertyManagerPageControlType_e.swControlType_Button
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        ' Both buttons are added straight to the page rather than to a group, with indented
        ' alignment. Show sets no state on them.
        button1 = ppage.AddControl(option9ID, ControlType, cwLanguage.clsLanguage.langStr(923), Style, controlOptions, cwLanguage.clsLanguage.langStr(1099))

        Style = swPropertyManagerPageControlLeftAlign_e.swControlAlign_Indent
        ControlType = swPropertyManagerPageControlType_e.swControlType_Button
        controlOptions = swAddControlOptions_e.swControlOptions_Visible + swAddControlOptions_e.swControlOptions_Enabled
        ' The caption and tooltip come from separate strings, langStr(924) and langStr(1100).
        button2 = ppage.AddControl(option10ID, ControlType, cwLanguage.clsLanguage.langStr(924), Style, controlOptions, cwLanguage.clsLanguage.langStr(1100))

    End Sub

End Class
