Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports cwDPIHelper
Imports cwSetupWizardGui
Imports cwPropertiesCtl
Imports cwOPTDEF
Imports cwLanguage
Imports cwLanguage.clsLanguage

Partial Public Class frmMain
    Inherits DevComponents.DotNetBar.Office2007Form

    Private WithEvents TabItem2 As DevComponents.DotNetBar.TabItem
    Private WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Private WithEvents lblCount As DevComponents.DotNetBar.LabelItem
    Private WithEvents lblFeedback As DevComponents.DotNetBar.LabelItem

#Region "Member Variables"

    ''' <summary>
    ''' Settings are read from an INI file under the user's roaming application data folder.
    ''' </summary>
    Dim iniFileObj As New cwUDTDEF.clsCREATEINI(String.Concat(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), IO.Path.DirectorySeparatorChar, "CircuitWorks", IO.Path.DirectorySeparatorChar, "cwSettings.ini"))
    ''' <summary>
    ''' -1 means no column header has been right-clicked.
    ''' </summary>
    Dim rightClickedColIndex As Integer = -1
    Private filteredComponentList As New ListView
    Private copyOfComponentList As New ListView
    Private cbBoxControls As New ArrayList
    Private filterBtnControls As New ArrayList
    Private clearFilterBtnControls As New ArrayList
    Private objDatabase As belbeLor.clsLibrary = belbeLor.clsLibrary.Instance()

    Private SortAscending As Boolean = True
    Private AppName As String = ""

    Private rm As New System.Resources.ResourceManager("cwlibrary.resImages", Assembly.GetExecutingAssembly())


    Private objDPIHelper As clsCWDPIHelper = clsCWDPIHelper.Instance
    Private imgSize As Integer = objDPIHelper.GetImageSize
    Private dpiScaleFactor As Single = 1

    Private WithEvents objFind As frmFind ' for Find and Replace form

#End Region

    Public Sub New()

        InitializeComponent()
        ' define form font
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25)

        ' determine the scale factor for high DPI displays
        Dim objGraphics As Graphics = Me.CreateGraphics()
        ' Scaling applies only above 96 DPI, so the factor never drops below 1. At 144 DPI it is
        ' 144 / 96 = 1.5, and a 150 px column becomes 225 px.
        If objGraphics.DpiX > 96 Then
            dpiScaleFactor = objGraphics.DpiX / 96
        End If
        objGraphics.Dispose()

        ' Set the delay in milliseconds...
        componentsSearchBox.Delay = 1000


        ' The wait cursor covers image loading and building the filter controls. It is reset at
        ' the end of the constructor.
        Me.Cursor = Cursors.WaitCursor

        TranslateForm()

        ' The list is cleared before adding so the eight images get indexes 0 to 7 in the order
        ' below. Those indexes must match the status values in the option definitions, so never
        ' insert or reorder images.
        ImageList1.Images.Clear()

        '!!! THIS ORDER CORRESPONDS TO THOSE DEFINED IN OPTION DEFNITIONS
        '    Normal chip 0
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWChip", enumImageType.Normal))
        '    Component from Library - File not ignored but file is missing 1
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWComponentWarning", enumImageType.Normal))
        '    Ignore file from library 2
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWComponentIgnore", enumImageType.Normal))
        '    Component from PDM 3 (Currently not used!)
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWChipPDM2", enumImageType.Normal))

        '    Normal Mechanical cpt 4
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "Mechanical_cpt", enumImageType.Normal))
        '    Warning Mechanical cpt 5
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWMechanicalCptWarning", enumImageType.Normal))
        '    Ignore Mechanical cpt 6
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWMechanicalCptIgnore", enumImageType.Normal))
        '    Component from PDM 7
        ImageList1.Images.Add(objDPIHelper.GetImageResource(rm, "I_CWMechanicalCptFromPDM", enumImageType.Normal))


        '   *** search box item set-up for clear btn etc ***
        btnClearComponentSearch.BackgroundImage = objDPIHelper.GetImageResource(rm, "I_CWSearchClose", enumImageType.Normal)
        ' The clear button is sized to the DPI-dependent image size, so it scales with the
        ' display.
        btnClearComponentSearch.Width = imgSize
        btnClearComponentSearch.Height = imgSize

        ' The clear button goes behind, and the search picture then takes the same bounds. The
        ' picture covers the button until it is hidden.
        btnClearComponentSearch.SendToBack()    '   ensure that search image is moved to front and layed over clear button
        PictureSearch.Image = objDPIHelper.GetImageResource(rm, "I_CWFind", enumImageType.Normal)
        ' This must follow the width and height set above, because the picture copies the button's
        ' bounds.
        PictureSearch.SetBounds(btnClearComponentSearch.Bounds.X, btnClearComponentSearch.Bounds.Y, btnClearComponentSearch.Bounds.Width, btnClearComponentSearch.Bounds.Height)
        PictureSearch.Show()

        '   ***   ATTRIB 'ADD NEW COLUMN' ***
        btnAddNewPropertyColumn.BackgroundImage = objDPIHelper.GetImageResource(rm, "I_CWAddColumn", enumImageType.Normal)
        Dim toolTip1 As New ToolTip()
        toolTip1.SetToolTip(btnAddNewPropertyColumn, langStr(2137))

        ' Width 0 hides a column while keeping its index. Modes 0 to 3 choose which name columns
        ' show. Any other value leaves the designer widths.
        Select Case clsOptions.Instance.MatchNameBy
            Case 0
                ' With Option Strict Off, the Single result is converted implicitly to the Integer
                ' width. At 125% scaling, 150 * 1.25 = 187.5 becomes 188.
                ComponentList.Columns(0).Width = 150.0F * dpiScaleFactor
                ComponentList.Columns(1).Width = 0
                ComponentList.Columns(2).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(3).Width = 0
                ComponentList.Columns(4).Width = 0
            Case 1
                ComponentList.Columns(0).Width = 150.0F * dpiScaleFactor
                ComponentList.Columns(1).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(2).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(3).Width = 0
                ComponentList.Columns(4).Width = 0
            Case 2
                ComponentList.Columns(0).Width = 0
                ComponentList.Columns(1).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(2).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(3).Width = 0
                ComponentList.Columns(4).Width = 0
            Case 3
                ComponentList.Columns(0).Width = 150.0F * dpiScaleFactor
                ComponentList.Columns(1).Width = 0
                ComponentList.Columns(2).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(3).Width = 100.0F * dpiScaleFactor
                ComponentList.Columns(4).Width = 0
        End Select


        ' The import form is created once here and kept for the life of this form.
        objImportPartForm = New frmImportPart()

        ' initialize instance of Find form in memory
        Me.objFind = New frmFind()

        'Set the properties window to display in compact mode
        ctlComponent.SetDisplayMode(cwPropertiesCtl.ctlComponent.PropDisplayStyle.Compact)
        EnableEditWindow(False)

        ' create an instance of each filter control
        For i As Integer = 0 To ComponentList.Columns.Count - 1
            CreateFilterControls(ComponentList.Columns(i).Text)
        Next i

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds one combo box, filter button and clear-filter button for a column. None are added to
    ''' the form's Controls here. The combo box starts disabled and hidden, and so does the clear
    ''' button.
    ''' </summary>
    Private Sub CreateFilterControls(ByVal fltrCtrlColName As String)
        Dim aCombobox As New ComboBox
        Dim aFilterBtn As New Button
        Dim aClearFilterBtn As New Button

        'define the various properties of aCombobox
        aCombobox.Name = String.Concat("cbFilter_", fltrCtrlColName)
        ' The Name and Tag both embed the column heading. Duplicate headings would give controls
        ' with identical names.
        aCombobox.Tag = String.Concat("cbFilter_", fltrCtrlColName)
        aCombobox.Enabled = False
        aCombobox.DropDownStyle = ComboBoxStyle.DropDownList
        aCombobox.FlatStyle = FlatStyle.Flat
        aCombobox.Hide()
        aCombobox.DropDownHeight = 105

        ' One handler serves every column's combo box. Each added combo box registers it again.
        AddHandler aCombobox.SelectedIndexChanged, AddressOf FilterComboBox_SelectedIndexChanged
        AddHandler aCombobox.DropDown, AddressOf FilterComboBox_AdjustComboBoxWidth

        cbBoxControls.Add(aCombobox)

        'define the various properties of aFilterButton
        aFilterBtn.Name = String.Concat("btnFilter_", fltrCtrlColName)
        aFilterBtn.Tag = String.Concat("btnFilter_", fltrCtrlColName)
        aFilterBtn.Width = imgSize
        aFilterBtn.Height = imgSize
        aFilterBtn.FlatStyle = FlatStyle.Flat
        aFilterBtn.FlatAppearance.BorderSize = 0
        aFilterBtn.BackColor = Color.White
        aFilterBtn.BackgroundImage = objDPIHelper.GetImageResource(rm, "Filter", enumImageType.Normal)
        aFilterBtn.BackgroundImageLayout = ImageLayout.None
        aFilterBtn.ImageAlign = ContentAlignment.MiddleCenter

        'by default hide the description and library filter buttons, until project vs library is determined.
        If fltrCtrlColName.Equals(langStr(337)) Or fltrCtrlColName.ToUpper.Equals(String.Concat(langStr(337), " (", langStr(1014), ")").ToUpper) Or fltrCtrlColName.ToUpper.Equals(String.Concat(langStr(337), " (", langStr(1015), ")").ToUpper) Or fltrCtrlColName.ToUpper.Equals(String.Concat(langStr(337), " (INCH)").ToUpper) Then
            aFilterBtn.Hide()
        End If

        ' A new ToolTip is made for each button, and the field keeps only the last one. Each
        ' earlier ToolTip still shows text for its own button.
        filterToolTip = New ToolTip()
        filterToolTip.SetToolTip(aFilterBtn, langStr(2158))

        'overcome the deficiency of Control Array by creating a Collection or array of objects
        AddHandler aFilterBtn.Click, AddressOf FilterButton_Click

        'add button obect to filter buttons control array
        filterBtnControls.Add(aFilterBtn)

        ' This clears only the local variable. The button stays reachable through
        ' filterBtnControls.
        aFilterBtn = Nothing

        '_________________________________________________________________

        'define the various properties of aClearFilterButton
        aClearFilterBtn.Name = String.Concat("btnClearFilter_", fltrCtrlColName)
        aClearFilterBtn.Tag = String.Concat("btnClearFilter_", fltrCtrlColName)
        aClearFilterBtn.Width = imgSize
        aClearFilterBtn.Height = imgSize
        aClearFilterBtn.FlatStyle = FlatStyle.Flat
        aClearFilterBtn.FlatAppearance.BorderSize = 0
        aClearFilterBtn.BackColor = Color.Transparent
        aClearFilterBtn.BackgroundImage = objDPIHelper.GetImageResource(rm, "I_CWSearchClose", enumImageType.Normal)
        aClearFilterBtn.BackgroundImageLayout = ImageLayout.None
        aClearFilterBtn.ImageAlign = ContentAlignment.MiddleCenter
        aClearFilterBtn.Hide()

        filterToolTip = New ToolTip()
        filterToolTip.SetToolTip(aClearFilterBtn, langStr(2159))

        'overcome the deficiency of Control Array by creating a Collection or array of objects
        AddHandler aClearFilterBtn.Click, AddressOf ClearFilterButton_Click

        'add button obect to clear filter buttons control array
        clearFilterBtnControls.Add(aClearFilterBtn)

        ' The button stays reachable through clearFilterBtnControls. Only the local reference is
        ' dropped.
        aClearFilterBtn = Nothing

        '_________________________________________________________________

        aCombobox = Nothing

    End Sub


End Class
