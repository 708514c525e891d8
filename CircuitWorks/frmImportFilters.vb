Public Class frmImportFilters

    ''' <summary>
    ''' Starts True, so closing by Esc or the title bar counts as cancel. Only Apply sets it False.
    ''' </summary>
    Friend UserCancelled As Boolean = True
    Dim rm As New System.Resources.ResourceManager("CircuitWorks.ResImages", System.Reflection.Assembly.GetExecutingAssembly()) ' Resource file for images used in toolbar.
    Dim objDPIHelper As cwDPIHelper.clsCWDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance()
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Font = New Drawing.Font("Segoe UI", 8.25)
        TranslateForm()
    End Sub
    Private Sub TranslateForm()
        lblCaption.Text = cwLanguage.clsLanguage.langStr(716) 'The following rules will be applied to the currently open file:
        lblApply.Text = cwLanguage.clsLanguage.langStr(717) 'Click 'Apply' to apply the rules
        btnOK.Text = cwLanguage.clsLanguage.langStr(718) 'Apply
        btnCancel.Text = cwLanguage.clsLanguage.langStr(719) 'Cancel
        ' Colour depth and size are set before any image is added, because changing them on a
        ' filled ImageList drops its images.
        ilListView.ColorDepth = ColorDepth.Depth32Bit
        ilListView.ImageSize = New Size(objDPIHelper.GetImageSize, objDPIHelper.GetImageSize)
        ilListView.Images.Clear()
        ' Images are added in key order "0" to "8", so each key equals its index. SetRules relies
        ' on this order.
        ilListView.Images.Add("0", objDPIHelper.GetImageResource(rm, "I_CWComponentFilter"))
        ilListView.Images.Add("1", objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHolesFilter"))
        ilListView.Images.Add("2", objDPIHelper.GetImageResource(rm, "I_CWPlatedHolesFilter"))
        ilListView.Images.Add("3", objDPIHelper.GetImageResource(rm, "I_CWTracesFilter"))
        ilListView.Images.Add("4", objDPIHelper.GetImageResource(rm, "I_CWPadsFilter"))
        ilListView.Images.Add("5", objDPIHelper.GetImageResource(rm, "I_CWFilledAreasFilter"))
        ilListView.Images.Add("6", objDPIHelper.GetImageResource(rm, "I_CWTextFilter"))
        ilListView.Images.Add("7", objDPIHelper.GetImageResource(rm, "I_CWKeepoutFilter"))
        ilListView.Images.Add("8", objDPIHelper.GetImageResource(rm, "I_CWViasFilter"))
    End Sub
    ''' <summary>
    ''' Clears the list and shows the first nRules entries of Rules, so nRules must not exceed that
    ''' count.
    ''' </summary>
    Public Sub SetRules(ByRef objRulesIn As cwUDTDEF.clsRules)

        lvRules.Items.Clear()

        Dim newRuleName As String
        Dim imageIndex As Byte

        ' put rules in listview
        For i As Integer = 0 To objRulesIn.nRules - 1
            Dim lvi As New ListViewItem ' new listview item for the given rule
            newRuleName = objRulesIn.Rules(i).ToString()
            ' set icon based on type
            Select Case objRulesIn.Rules(i).RuleGeometry
                Case cwUDTDEF.clsBaseComponent.ComponentType.Comp
                    imageIndex = 0
                Case cwUDTDEF.clsBaseComponent.ComponentType.NPH
                    imageIndex = 1
                Case cwUDTDEF.clsBaseComponent.ComponentType.PTH
                    imageIndex = 2
                Case cwUDTDEF.clsBaseComponent.ComponentType.Trace
                    imageIndex = 3
                Case cwUDTDEF.clsBaseComponent.ComponentType.Pad
                    imageIndex = 4
                Case cwUDTDEF.clsBaseComponent.ComponentType.FA
                    imageIndex = 5
                Case cwUDTDEF.clsBaseComponent.ComponentType.Text
                    imageIndex = 6
                Case cwUDTDEF.clsBaseComponent.ComponentType.Via
                    imageIndex = 8
                ' Every geometry not listed above, keepout included, gets the keepout icon at
                ' index 7.
                Case Else
                    imageIndex = 7
            End Select

            ' add to listview
            lvi.Text = newRuleName
            lvi.ImageIndex = imageIndex
            lvi.EnsureVisible()      ' scroll till visible
            lvRules.Items.Add(lvi)
        Next
        ' The column is fitted to the rules now that they are listed.
        Rules.Width = -1

    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult; the outcome is carried by UserCancelled.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        UserCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        UserCancelled = True
        Me.Close()
    End Sub
End Class
