Imports cwOPTDEF
Imports cwUDTDEF

' The colour list of the Features page: one row per entity type the program colours, with its CAD
' feature name and its preview and model colours. Edits go straight into the options' feature
' settings; Cancel reloads them.
Partial Public Class frmOptions

    ''' <summary>The entity types of the colour list, by the names shown in its first column.</summary>
    Private Shared ReadOnly ColourListTypes() As String = clsFeature.ListedTypes

    ''' <summary>
    ''' Shows one list row per entity type in ColourListTypes and lets the user edit the selected
    ''' row's feature name and its preview and model colours. InitColourList builds the rows and
    ''' tags each with its clsFeature from the shared options instance. Selecting a row copies its
    ''' name and colours into the editor boxes. Clicking a colour box opens this one dialog and
    ''' writes the chosen RGB back to the tagged feature, then ShowFeatureColours repaints the row.
    ''' Because Tag is the options' own feature object, every edit changes the settings at once, and
    ''' reusing one dialog keeps its custom colours between picks.
    ''' </summary>
    Private ReadOnly ColourDialog As New ColorDialog With {.FullOpen = True}

    ''' <summary>Fills the colour list from the options' feature settings.</summary>
    Private Sub InitColourList()
        lvColours.BeginUpdate()
        lvColours.Items.Clear()
        For Each typeName As String In ColourListTypes
            ' Enum.Parse ignores case but throws if a listed name is not a ComponentType member.
            Dim feature As clsFeature = clsOptions.Instance.GetFeature(CType([Enum].Parse(GetType(clsBaseComponent.ComponentType), typeName, True), clsBaseComponent.ComponentType))
            ' With UseItemStyleForSubItems False, each colour cell shows its own BackColor.
            Dim item As New ListViewItem(typeName) With {.Tag = feature, .UseItemStyleForSubItems = False}
            item.SubItems.Add(feature.FeatureName)
            ' The two empty cells show colour only, through the BackColor set by
            ' ShowFeatureColours.
            item.SubItems.Add("")
            item.SubItems.Add("")
            lvColours.Items.Add(item)
            ShowFeatureColours(item)
        Next
        lvColours.EndUpdate()
        ' Selecting the first row raises SelectedIndexChanged, which fills the editor boxes.
        If lvColours.Items.Count > 0 Then lvColours.Items(0).Selected = True
    End Sub

    Private Sub ShowFeatureColours(ByVal item As ListViewItem)
        Dim feature As clsFeature = DirectCast(item.Tag, clsFeature)
        item.SubItems(1).Text = feature.FeatureName
        ' FromArgb gives an opaque colour and throws if a component is outside 0 to 255.
        item.SubItems(2).BackColor = Color.FromArgb(feature.PreviewRed, feature.PreviewGreen, feature.PreviewBlue)
        item.SubItems(3).BackColor = Color.FromArgb(feature.ModelRed, feature.ModelGreen, feature.ModelBlue)
    End Sub

    Private Function SelectedFeatureItem() As ListViewItem
        If lvColours.SelectedItems.Count = 0 Then Return Nothing
        Return lvColours.SelectedItems(0)
    End Function

    Private Sub lvColours_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvColours.SelectedIndexChanged
        Dim item As ListViewItem = SelectedFeatureItem()
        ' The event also fires with nothing selected, for example while one row is deselected
        ' before another is selected.
        If item Is Nothing Then Return
        pbPreviewColour.BackColor = item.SubItems(2).BackColor
        pbModelColour.BackColor = item.SubItems(3).BackColor
        ' Setting the text also raises TextChanged, which writes the same name back to the
        ' feature.
        txtFeatureName.Text = DirectCast(item.Tag, clsFeature).FeatureName
    End Sub

    ''' <summary>Asks for a colour starting from the box's one; the colour chosen, or Nothing.</summary>
    Private Function PickColour(ByVal box As PictureBox) As Color?
        If SelectedFeatureItem() Is Nothing Then Return Nothing
        ColourDialog.Color = box.BackColor
        ' On Cancel neither the box nor the feature changes.
        If ColourDialog.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
        box.BackColor = ColourDialog.Color
        Return ColourDialog.Color
    End Function

    Private Sub pbModelColour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbModelColour.Click
        Dim c As Color? = PickColour(pbModelColour)
        If Not c.HasValue Then Return
        Dim feature As clsFeature = DirectCast(SelectedFeatureItem().Tag, clsFeature)
        ' Only the R, G and B bytes are stored; the alpha is dropped.
        feature.ModelRed = c.Value.R : feature.ModelGreen = c.Value.G : feature.ModelBlue = c.Value.B
        ShowFeatureColours(SelectedFeatureItem())
    End Sub

    Private Sub pbPreviewColour_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbPreviewColour.Click
        Dim c As Color? = PickColour(pbPreviewColour)
        If Not c.HasValue Then Return
        Dim feature As clsFeature = DirectCast(SelectedFeatureItem().Tag, clsFeature)
        feature.PreviewRed = c.Value.R : feature.PreviewGreen = c.Value.G : feature.PreviewBlue = c.Value.B
        ShowFeatureColours(SelectedFeatureItem())
    End Sub

    Private Sub txtFeatureName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtFeatureName.TextChanged
        Dim item As ListViewItem = SelectedFeatureItem()
        If item Is Nothing Then Return
        ' Each keystroke updates the feature's name straight away.
        DirectCast(item.Tag, clsFeature).FeatureName = txtFeatureName.Text
        item.SubItems(1).Text = txtFeatureName.Text
    End Sub

End Class
