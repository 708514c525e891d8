' Applies the user's chosen language and DPI-scaled images to the main ribbon form in one pass.
' TranslateForm first copies the language from the options singleton into cwLanguage.clsLanguage,
' so every later langStr(n) call returns text in that language. It then rebuilds the list-view
' image list and walks the ribbon, the dockable bars, the list and tree columns and a context
' menu. Most buttons get a caption, an image from rm through objDPIHelper, and a SuperTooltipInfo
' that SetTooltipFooter initializes before header and body are filled and SuperTooltip1 registers
' it. Because every value is simply reassigned, the routine can be run again after a language or
' scale change without piling up state.
Imports cwLanguage.clsLanguage
Imports DevComponents.DotNetBar
Imports cwOPTDEF

Partial Public Class frmCWMain
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' The language assignment below must stay the first step, because every langStr call after it
    ''' depends on it; moving it lower would leave the earlier controls in the old language. Apart
    ''' from the image list, which is cleared and rebuilt, each step only overwrites a property. A
    ''' second call therefore replaces text, images and tooltips rather than adding to them.
    ''' </summary>
    Private Sub TranslateForm()
        ' this procedure goes through the form and translates all the elements
        ' to the language currently defined by cwLanguage.clsLanguage.
        ' there should be a language entry originally in the UI for every item
        ' that needs to be translated. the UI/.rc should be seen as the reference
        ' language. some additional vocabulary is added later to fit the needs
        ' of some of the new or replacement objects added in the vb 6 application
        ' if any elements in the UI need to be changed, make sure to also make the
        ' same change at this procedure

        '*** general Tasks
        '***************************************
        '	assign chosen language to cwlanguage
        '***************************************
        cwLanguage.clsLanguage.CurrentLanguage = clsOptions.Instance.CurrentLanguage
        '***************************************
        '	Ribbon Tabs
        '***************************************
        ' other tabs are used as submenu items and have labels that need to be
        ' updated every time the main window names and sizes are updated
        DirectCast(rbTabTools, ButtonItem).Text = langStr(621)
        ' The tabs are cast to ButtonItem so their Text can be set like that of any other ribbon
        ' button.
        DirectCast(rbTabPreview, ButtonItem).Text = langStr(622)
        DirectCast(rbTabChanges, ButtonItem).Text = langStr(2921)
        ' The same string index, 2922, is reused for rbPlatformCollab further down, so both labels
        ' change together when that translation changes.
        DirectCast(rbTab3DEXP, ButtonItem).Text = langStr(2922)

        '***************************************
        '	Image List fix
        '***************************************
        ' I noticed that when the window resizes the icons in the treeview controls disappear
        Dim IL(17) As Image
        ' Entries 0 through 17 are read into IL before Clear runs, because Clear empties the
        ' collection. The image list must already hold at least 18 images here, or Images(n)
        ' throws for the first missing index.
        IL(0) = Me.ilListView.Images(0)
        IL(1) = Me.ilListView.Images(1)
        IL(2) = Me.ilListView.Images(2)
        IL(3) = Me.ilListView.Images(3)
        IL(4) = Me.ilListView.Images(4)
        IL(5) = Me.ilListView.Images(5)
        IL(6) = Me.ilListView.Images(6)
        IL(7) = Me.ilListView.Images(7)
        IL(8) = Me.ilListView.Images(8)
        IL(9) = Me.ilListView.Images(9)
        IL(10) = Me.ilListView.Images(10)
        IL(11) = Me.ilListView.Images(11)
        IL(12) = Me.ilListView.Images(12)
        IL(13) = Me.ilListView.Images(13)
        IL(14) = Me.ilListView.Images(14)
        IL(15) = Me.ilListView.Images(15)
        IL(16) = Me.ilListView.Images(16)
        IL(17) = Me.ilListView.Images(17)
        ' The list is emptied before ColorDepth and ImageSize are changed, so the new settings
        ' apply to the images that are added afterwards.
        Me.ilListView.Images.Clear()
        ' Transparency, 24-bit depth and a square size from objDPIHelper.GetImageSize are set on
        ' the empty list. ImageList draws every image it holds at ImageSize, so with a helper size
        ' of 24 each entry is shown as 24 by 24.
        Me.ilListView.TransparentColor = System.Drawing.Color.Transparent
        Me.ilListView.ColorDepth = ColorDepth.Depth24Bit
        Me.ilListView.ImageSize = New Size(objDPIHelper.GetImageSize(), objDPIHelper.GetImageSize())
        ' Each key is the text of the index the entry lands on, so key "0" is index 0 and key "37"
        ' is index 37. The position comes only from the order of the Add calls; inserting or
        ' removing a call shifts every later entry, and anything that refers to an image by number
        ' would then show the wrong picture.
        Me.ilListView.Images.Add("0", IL(0))
        Me.ilListView.Images.Add("1", IL(1))
        ' Slots 2, 3, 6 and 11 are filled from rm through the DPI helper instead of from the saved
        ' copies. All other slots up to 17 put back the image that was at the same index before
        ' Clear.
        Me.ilListView.Images.Add("2", objDPIHelper.GetImageResource(rm, "Save", False))
        Me.ilListView.Images.Add("3", objDPIHelper.GetImageResource(rm, "I_CWComponentNew", False))
        ' IL(4) goes back into position 4, keeping its old index, so saved images are always
        ' returned to the slot they came from.
        Me.ilListView.Images.Add("4", IL(4))
        Me.ilListView.Images.Add("5", IL(5))
        Me.ilListView.Images.Add("6", objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHoles", False))
        Me.ilListView.Images.Add("7", IL(7))
        Me.ilListView.Images.Add("8", IL(8))
        Me.ilListView.Images.Add("9", IL(9))
        Me.ilListView.Images.Add("10", IL(10))
        ' Slot 11 follows the same rule as slots 2, 3 and 6: a resource image fetched at the
        ' current scale takes the place of the saved one.
        Me.ilListView.Images.Add("11", objDPIHelper.GetImageResource(rm, "I_CWComponentRemove", False))
        Me.ilListView.Images.Add("12", IL(12))
        Me.ilListView.Images.Add("13", IL(13))
        Me.ilListView.Images.Add("14", IL(14))
        Me.ilListView.Images.Add("15", IL(15))
        Me.ilListView.Images.Add("16", IL(16))
        Me.ilListView.Images.Add("17", IL(17))
        ' From index 18 on, every entry comes only from resources, because the saved array ends at
        ' index 17.
        Me.ilListView.Images.Add("18", objDPIHelper.GetImageResource(rm, "I_CWPlatedHoles", False))
        Me.ilListView.Images.Add("19", objDPIHelper.GetImageResource(rm, "I_CWKeepout", False))
        Me.ilListView.Images.Add("20", objDPIHelper.GetImageResource(rm, "I_CWPads", False))
        Me.ilListView.Images.Add("21", objDPIHelper.GetImageResource(rm, "I_CWFilledAreas", False))
        Me.ilListView.Images.Add("22", objDPIHelper.GetImageResource(rm, "I_CWTraces", False))
        ' Resource names are passed to GetImageResource as written, with False as the last
        ' argument in every call in this routine.
        Me.ilListView.Images.Add("23", objDPIHelper.GetImageResource(rm, "I_CWComponentMoved", False))
        Me.ilListView.Images.Add("24", objDPIHelper.GetImageResource(rm, "I_CWPCBNew", False))
        Me.ilListView.Images.Add("25", objDPIHelper.GetImageResource(rm, "I_CWMailRejected", False))
        Me.ilListView.Images.Add("26", objDPIHelper.GetImageResource(rm, "I_CWMailAccepted", False))
        ' Indices 25 to 27 and 28 to 31 are consecutive groups. Code that picks an image by offset
        ' from the first index of a group relies on this order.
        Me.ilListView.Images.Add("27", objDPIHelper.GetImageResource(rm, "I_CWMailChanged", False))
        Me.ilListView.Images.Add("28", objDPIHelper.GetImageResource(rm, "I_CWOutline", False))
        Me.ilListView.Images.Add("29", objDPIHelper.GetImageResource(rm, "I_CWOutlineAdded", False))
        Me.ilListView.Images.Add("30", objDPIHelper.GetImageResource(rm, "I_CWOutlineMoved", False))
        Me.ilListView.Images.Add("31", objDPIHelper.GetImageResource(rm, "I_CWOutlineRemoved", False))

        ' replacement icons 
        Me.ilListView.Images.Add("32", objDPIHelper.GetImageResource(rm, "Inbox2_new", False))
        ' The entries from 32 on are added after the 0 to 31 block, so they get the next free
        ' indices and no earlier index moves.
        Me.ilListView.Images.Add("33", objDPIHelper.GetImageResource(rm, "I_CWLayer", False))
        Me.ilListView.Images.Add("34", objDPIHelper.GetImageResource(rm, "I_CWConductiveLayer", False))
        Me.ilListView.Images.Add("35", objDPIHelper.GetImageResource(rm, "I_CWLayerHidden", False))
        Me.ilListView.Images.Add("36", objDPIHelper.GetImageResource(rm, "I_CWVias", False))
        ' Index 37 is the only entry read straight from rm.GetObject and cast to Image, without
        ' the DPI helper. ResourceManager.GetObject returns Nothing when the name is not found,
        ' and the cast passes Nothing through to Add.
        Me.ilListView.Images.Add("37", CType(Me.rm.GetObject("I_Critical2"), System.Drawing.Image))

        '***************************************
        '	Filter Panel
        '***************************************
        'Filters
        rbFilter.Text = langStr(623)
        ' Select by type
        btnComponents.Text = langStr(581)
        ' Every filter button follows the same order: caption, image, a new SuperTooltipInfo,
        ' SetTooltipFooter, header and body text, and last the registration with SuperTooltip1.
        ' The footer is set before the texts, and each button gets its own newly created object.
        btnComponents.Image = objDPIHelper.GetImageResource(rm, "I_CWComponentFilter", False)
        ' suTTI is declared once here and reassigned to a new instance before each later button.
        ' Each SetSuperTooltip call therefore receives a different object.
        Dim suTTI As New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(648)
        suTTI.BodyText = langStr(649)
        ' SetSuperTooltip ties this info object to btnComponents. Running the routine again calls
        ' it with a new object for the same button.
        SuperTooltip1.SetSuperTooltip(btnComponents, suTTI)
        ' Captions and tooltip texts use separate string indices. Here the caption is 580, and the
        ' header and body are the pair 650/651.
        btnNonPlated.Text = langStr(580)
        btnNonPlated.Image = objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHolesFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(650)
        suTTI.BodyText = langStr(651)
        SuperTooltip1.SetSuperTooltip(btnNonPlated, suTTI)
        btnPlated.Text = langStr(579)
        btnPlated.Image = objDPIHelper.GetImageResource(rm, "I_CWPlatedHolesFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(652)
        suTTI.BodyText = langStr(653)
        SuperTooltip1.SetSuperTooltip(btnPlated, suTTI)
        btnTraces.Text = langStr(592)
        btnTraces.Image = objDPIHelper.GetImageResource(rm, "I_CWTracesFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(654)
        suTTI.BodyText = langStr(655)
        SuperTooltip1.SetSuperTooltip(btnTraces, suTTI)
        btnPads.Text = langStr(593)
        btnPads.Image = objDPIHelper.GetImageResource(rm, "I_CWPadsFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(656)
        suTTI.BodyText = langStr(657)
        SuperTooltip1.SetSuperTooltip(btnPads, suTTI)
        btnFilledAreas.Text = langStr(594)
        btnFilledAreas.Image = objDPIHelper.GetImageResource(rm, "I_CWFilledAreasFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        ' The filled-areas tooltip uses 662/663, while the pads tooltip above uses 656/657. The
        ' pairs follow no button order, so check each index on its own line.
        suTTI.HeaderText = langStr(662)
        suTTI.BodyText = langStr(663)
        SuperTooltip1.SetSuperTooltip(btnFilledAreas, suTTI)
        ' Vias use indices in the 1500s, not the 600s, like the other via entries in the Show
        ' panel below.
        btnVias.Text = langStr(1508)
        btnVias.Image = objDPIHelper.GetImageResource(rm, "I_CWViasFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1552)
        suTTI.BodyText = langStr(1553)
        SuperTooltip1.SetSuperTooltip(btnVias, suTTI)
        btnOutlines.Text = langStr(624)
        btnOutlines.Image = objDPIHelper.GetImageResource(rm, "I_CWKeepoutFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(658)
        suTTI.BodyText = langStr(659)
        SuperTooltip1.SetSuperTooltip(btnOutlines, suTTI)
        btnNotes.Text = langStr(595)
        btnNotes.Image = objDPIHelper.GetImageResource(rm, "I_CWTextFilter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(660)
        suTTI.BodyText = langStr(661)
        SuperTooltip1.SetSuperTooltip(btnNotes, suTTI)
        ' Filter settings
        rbFilterSettings.Text = langStr(625)
        ' For the import and export buttons the tooltip header reuses the caption index (626,
        ' 627), so caption and header always show the same text.
        btnImportFilters.Text = langStr(626)
        btnImportFilters.Image = objDPIHelper.GetImageResource(rm, "I_CWOpenFilters", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(626)
        suTTI.BodyText = langStr(665)
        SuperTooltip1.SetSuperTooltip(btnImportFilters, suTTI)
        btnExportFilters.Text = langStr(627)
        btnExportFilters.Image = objDPIHelper.GetImageResource(rm, "I_CWSaveFilters", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(627)
        suTTI.BodyText = langStr(666)
        SuperTooltip1.SetSuperTooltip(btnExportFilters, suTTI)

        '***************************************
        '	Library
        '***************************************
        rbLibrary.Text = langStr(628)
        ' The ribbon bar and its only button share index 628. The Properties (167) and Compare
        ' (629) blocks below follow the same pattern.
        btnLibrary.Text = langStr(628)
        btnLibrary.Image = objDPIHelper.GetImageResource(rm, "I_Library", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(628)
        suTTI.BodyText = langStr(667)
        SuperTooltip1.SetSuperTooltip(btnLibrary, suTTI)

        '***************************************
        '	Properties
        '***************************************
        rbProperties.Text = langStr(167)
        btnProperties.Text = langStr(167)
        btnProperties.Image = objDPIHelper.GetImageResource(rm, "Properties", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(167)
        suTTI.BodyText = langStr(1320)
        SuperTooltip1.SetSuperTooltip(btnProperties, suTTI)

        '***************************************
        '	Compare
        '***************************************
        rbCompare.Text = langStr(629)
        btnCompare.Text = langStr(629)
        btnCompare.Image = objDPIHelper.GetImageResource(rm, "Compare", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(629)
        suTTI.BodyText = langStr(668)
        SuperTooltip1.SetSuperTooltip(btnCompare, suTTI)

        '***************************************
        '	MCAD Design
        '***************************************
        rbSolidWorks.Text = langStr(630)

        ' The MCAD panel title is set first, on the line above. Its width is measured only after
        ' the caption texts below have been assigned.
        btnToCAD.Text = langStr(631)
        btnToCAD.Image = objDPIHelper.GetImageResource(rm, "I_BuildSWAssembly", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(631)
        suTTI.BodyText = langStr(1114)
        SuperTooltip1.SetSuperTooltip(btnToCAD, suTTI)
        btnFromCAD.Text = langStr(632)
        btnFromCAD.Image = objDPIHelper.GetImageResource(rm, "I_CWFromSW", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(632)
        suTTI.BodyText = langStr(670)
        SuperTooltip1.SetSuperTooltip(btnFromCAD, suTTI)

        'BMiObjectBuilder
        btnToBMPart.Text = langStr(2301)
        btnToBMPart.Image = objDPIHelper.GetImageResource(rm, "I_BuildSWPart", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(2301)
        suTTI.BodyText = langStr(2302)
        SuperTooltip1.SetSuperTooltip(btnToBMPart, suTTI)

        ' TextRenderer.MeasureText returns the pixel size of the translated rbSolidWorks title
        ' drawn in the form's font. Only the width is kept, in panelTitleWidth, so it follows the
        ' chosen language.
        Dim stringSize As Size
        stringSize = TextRenderer.MeasureText(rbSolidWorks.Text, Me.Font)
        Dim panelTitleWidth As Integer = stringSize.Width

        '***************************************
        '	Preview
        '***************************************
        rbPreview.Text = langStr(622)
        ' Zoom extents and zoom window take their captions and headers from the 1080s, but their
        ' bodies from 671 and 672.
        btnZoomExtents.Text = langStr(1080)
        btnZoomExtents.Image = objDPIHelper.GetImageResource(rm, "Zoom_Extent_SW2005", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1080)
        suTTI.BodyText = langStr(671)
        SuperTooltip1.SetSuperTooltip(btnZoomExtents, suTTI)
        btnZoomWindow.Text = langStr(1081)
        btnZoomWindow.Image = objDPIHelper.GetImageResource(rm, "Zoom_Window", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1081)
        suTTI.BodyText = langStr(672)
        SuperTooltip1.SetSuperTooltip(btnZoomWindow, suTTI)
        btnZoom.Text = langStr(635)
        btnZoom.Image = objDPIHelper.GetImageResource(rm, "Zoom_In_Out", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(635)
        suTTI.BodyText = langStr(673)
        SuperTooltip1.SetSuperTooltip(btnZoom, suTTI)
        btnPan.Text = langStr(636)
        btnPan.Image = objDPIHelper.GetImageResource(rm, "Pan", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(636)
        suTTI.BodyText = langStr(674)
        SuperTooltip1.SetSuperTooltip(btnPan, suTTI)
        btnTopView.Text = langStr(637)
        btnTopView.Image = objDPIHelper.GetImageResource(rm, "I_ViewOrientTop", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(637)
        suTTI.BodyText = langStr(675)
        SuperTooltip1.SetSuperTooltip(btnTopView, suTTI)
        ' The bottom view tooltip uses body 675, the same as the top view, so a single translation
        ' serves both orientation buttons.
        btnBottomView.Text = langStr(638)
        btnBottomView.Image = objDPIHelper.GetImageResource(rm, "I_ViewOrientBottom", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(638)
        suTTI.BodyText = langStr(675)
        SuperTooltip1.SetSuperTooltip(btnBottomView, suTTI)

        '***************************************
        '	Select by type
        '***************************************
        rbSelectFilter.Text = langStr(2003)
        ' The select-by-type buttons reuse the caption indices of the filter buttons (581, 580,
        ' 579, 592, 593, 594, 1508, 624), so one translation renames both rows. Their images come
        ' from separate I_Select resources.
        btnSelComps.Text = langStr(581)
        btnSelComps.Image = objDPIHelper.GetImageResource(rm, "I_SelectChip", False)
        btnSelNPTH.Text = langStr(580)
        btnSelNPTH.Image = objDPIHelper.GetImageResource(rm, "I_SelectNonPlatedHoles", False)
        btnSelPTH.Text = langStr(579)
        btnSelPTH.Image = objDPIHelper.GetImageResource(rm, "I_SelectPlatedHoles", False)
        btnSelTraces.Text = langStr(592)
        btnSelTraces.Image = objDPIHelper.GetImageResource(rm, "I_SelectTraces", False)
        btnSelPads.Text = langStr(593)
        btnSelPads.Image = objDPIHelper.GetImageResource(rm, "I_SelectPads", False)
        btnSelFilledAreas.Text = langStr(594)
        btnSelFilledAreas.Image = objDPIHelper.GetImageResource(rm, "I_SelectFilledAreas", False)
        btnSelVias.Text = langStr(1508)
        btnSelVias.Image = objDPIHelper.GetImageResource(rm, "I_SelectVias", False)
        btnSelKeepouts.Text = langStr(624)
        btnSelKeepouts.Image = objDPIHelper.GetImageResource(rm, "I_SelectKeepout", False)

        ' These buttons get their tooltips through AddTooltip with the button and two string
        ' indices instead of the inline pattern. The pairs run consecutively in steps of two, from
        ' 2004/2005 for components to 2018/2019 for keepouts.
        AddTooltip(btnSelComps, 2004, 2005)
        AddTooltip(btnSelNPTH, 2006, 2007)
        AddTooltip(btnSelPTH, 2008, 2009)
        AddTooltip(btnSelTraces, 2010, 2011)
        AddTooltip(btnSelPads, 2012, 2013)
        AddTooltip(btnSelFilledAreas, 2014, 2015)
        AddTooltip(btnSelVias, 2016, 2017)
        AddTooltip(btnSelKeepouts, 2018, 2019)

        '***************************************
        '	Show
        '***************************************
        rbShow.Text = langStr(639)
        ' Each Show button takes the same caption index as the matching filter button, but its own
        ' tooltip pair. The pairs run 676/677, 678/679 and so on up to 698/699 for Redraw.
        btnShowComponents.Text = langStr(581)
        btnShowComponents.Image = objDPIHelper.GetImageResource(rm, "I_CWChip", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(676)
        suTTI.BodyText = langStr(677)
        SuperTooltip1.SetSuperTooltip(btnShowComponents, suTTI)
        btnShowNonPlatedHoles.Text = langStr(580)
        ' The Show buttons use the plain image names, the same ones added to the image list at
        ' indices 6, 18, 19, 20, 21, 22 and 36, not the Filter or Select variants.
        btnShowNonPlatedHoles.Image = objDPIHelper.GetImageResource(rm, "I_CWNonPlatedHoles", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(678)
        suTTI.BodyText = langStr(679)
        SuperTooltip1.SetSuperTooltip(btnShowNonPlatedHoles, suTTI)
        btnShowPlatedHoles.Text = langStr(579)
        btnShowPlatedHoles.Image = objDPIHelper.GetImageResource(rm, "I_CWPlatedHoles", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(680)
        suTTI.BodyText = langStr(681)
        SuperTooltip1.SetSuperTooltip(btnShowPlatedHoles, suTTI)
        btnShowTraces.Text = langStr(592)
        btnShowTraces.Image = objDPIHelper.GetImageResource(rm, "I_CWTraces", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(682)
        suTTI.BodyText = langStr(683)
        SuperTooltip1.SetSuperTooltip(btnShowTraces, suTTI)
        btnShowPads.Text = langStr(593)
        btnShowPads.Image = objDPIHelper.GetImageResource(rm, "I_CWPads", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(684)
        suTTI.BodyText = langStr(685)
        SuperTooltip1.SetSuperTooltip(btnShowPads, suTTI)
        btnShowFilledAreas.Text = langStr(594)
        btnShowFilledAreas.Image = objDPIHelper.GetImageResource(rm, "I_CWFilledAreas", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(686)
        suTTI.BodyText = langStr(687)
        SuperTooltip1.SetSuperTooltip(btnShowFilledAreas, suTTI)
        btnShowKeepouts.Text = langStr(624)
        btnShowKeepouts.Image = objDPIHelper.GetImageResource(rm, "I_CWKeepout", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(688)
        suTTI.BodyText = langStr(689)
        SuperTooltip1.SetSuperTooltip(btnShowKeepouts, suTTI)
        ' Vias and layers interleave their pairs: vias use header 1509 with body 1511, and layers
        ' use 1510 with 1512.
        btnShowVias.Text = langStr(1508)
        btnShowVias.Image = objDPIHelper.GetImageResource(rm, "I_CWVias", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1509)
        suTTI.BodyText = langStr(1511)
        SuperTooltip1.SetSuperTooltip(btnShowVias, suTTI)
        btnShowLayers.Text = langStr(1503)
        btnShowLayers.Image = objDPIHelper.GetImageResource(rm, "I_CWLayers", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1510)
        suTTI.BodyText = langStr(1512)
        SuperTooltip1.SetSuperTooltip(btnShowLayers, suTTI)
        btnShowNotes.Text = langStr(595)
        btnShowNotes.Image = objDPIHelper.GetImageResource(rm, "I_CWText", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(690)
        suTTI.BodyText = langStr(691)
        SuperTooltip1.SetSuperTooltip(btnShowNotes, suTTI)
        ' btnShowFiltered and the buttons after it have captions from 640 to 643 and tooltip pairs
        ' continuing from 692/693.
        btnShowFiltered.Text = langStr(640)
        btnShowFiltered.Image = objDPIHelper.GetImageResource(rm, "Filter", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(692)
        suTTI.BodyText = langStr(693)
        SuperTooltip1.SetSuperTooltip(btnShowFiltered, suTTI)
        btnShowOrigins.Text = langStr(641)
        btnShowOrigins.Image = objDPIHelper.GetImageResource(rm, "I_CWOrigins", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(694)
        suTTI.BodyText = langStr(695)
        SuperTooltip1.SetSuperTooltip(btnShowOrigins, suTTI)
        btnShowRefDes.Text = langStr(642)
        btnShowRefDes.Image = objDPIHelper.GetImageResource(rm, "I_CWRefDes", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(696)
        suTTI.BodyText = langStr(697)
        SuperTooltip1.SetSuperTooltip(btnShowRefDes, suTTI)
        btnRedraw.Text = langStr(643)
        btnRedraw.Image = objDPIHelper.GetImageResource(rm, "Redraw", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(698)
        suTTI.BodyText = langStr(699)
        SuperTooltip1.SetSuperTooltip(btnRedraw, suTTI)

        '***************************************
        '	Windows
        '***************************************
        rbWindows.Text = langStr(644)
        ' Each tiling button repeats its caption index as its header (645, 646, 647), with bodies
        ' 700, 701 and 702 in order.
        btnHorizontal.Text = langStr(645)
        btnHorizontal.Image = objDPIHelper.GetImageResource(rm, "Tile_Horizontal", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(645)
        suTTI.BodyText = langStr(700)
        SuperTooltip1.SetSuperTooltip(btnHorizontal, suTTI)
        btnVertical.Text = langStr(646)
        btnVertical.Image = objDPIHelper.GetImageResource(rm, "Tile_Vertical", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(646)
        suTTI.BodyText = langStr(701)
        SuperTooltip1.SetSuperTooltip(btnVertical, suTTI)
        btnArrange.Text = langStr(647)
        btnArrange.Image = objDPIHelper.GetImageResource(rm, "I_CWTileCascade", False)
        suTTI = New SuperTooltipInfo
        SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(647)
        suTTI.BodyText = langStr(702)
        SuperTooltip1.SetSuperTooltip(btnArrange, suTTI)

        ' These three panels get only a title here; rbPlatformCollab reuses 2922 from the tab
        ' label set earlier.
        rbChanges.Text = langStr(1332)

        rbMessages.Text = langStr(1363)

        rbPlatformCollab.Text = langStr(2922)

        ' From here on the tooltips are set up with Call SetTooltipFooter. In VB.NET this behaves
        ' the same as calling without Call.
        btnSync.Text = langStr(1345)
        btnSync.Image = objDPIHelper.GetImageResource(rm, "I_CWSync3", False)

        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1345)
        suTTI.BodyText = langStr(1323)
        SuperTooltip1.SetSuperTooltip(btnSync, suTTI)

        ' The revert button's header repeats caption index 3019, but its body jumps to 3022.
        btnRevertMCADChanges.Text = langStr(3019)
        btnRevertMCADChanges.Image = objDPIHelper.GetImageResource(rm, "I_Revert_MCAD_Changes", False)

        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(3019)
        suTTI.BodyText = langStr(3022)
        SuperTooltip1.SetSuperTooltip(btnRevertMCADChanges, suTTI)

        ' Inbox and Sent Items are numbered in parallel: captions 1334 and 1335 double as headers,
        ' with bodies 1336 and 1337.
        btnInbox.Text = langStr(1334)
        btnInbox.Image = objDPIHelper.GetImageResource(rm, "I_CWInbox", False)
        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1334)
        suTTI.BodyText = langStr(1336)
        SuperTooltip1.SetSuperTooltip(btnInbox, suTTI)
        btnSentItems.Text = langStr(1335)
        btnSentItems.Image = objDPIHelper.GetImageResource(rm, "I_CWSentItems", False)
        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(1335)
        suTTI.BodyText = langStr(1337)
        SuperTooltip1.SetSuperTooltip(btnSentItems, suTTI)

        ' Push and pull have captions 2804 and 2805, but their bodies are 2924 and 2926, which are
        ' not next to the captions.
        btnPush.Text = langStr(2804)
        btnPush.Image = objDPIHelper.GetImageResource(rm, "I_SendChanges", False)
        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(2804)
        suTTI.BodyText = langStr(2924)
        SuperTooltip1.SetSuperTooltip(btnPush, suTTI)

        btnPull.Text = langStr(2805)
        btnPull.Image = objDPIHelper.GetImageResource(rm, "I_RequestUpdates", False)
        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(2805)
        suTTI.BodyText = langStr(2926)
        SuperTooltip1.SetSuperTooltip(btnPull, suTTI)

        ' The refresh button uses 2927 for its caption and header and 2928 for its body.
        btnRefreshConnection.Text = langStr(2927)
        btnRefreshConnection.Image = objDPIHelper.GetImageResource(rm, "I_RefreshConnection", False)
        suTTI = New SuperTooltipInfo
        Call SetTooltipFooter(suTTI)
        suTTI.HeaderText = langStr(2927)
        suTTI.BodyText = langStr(2928)
        SuperTooltip1.SetSuperTooltip(btnRefreshConnection, suTTI)

        ' The help tooltip is the one info object built here without SetTooltipFooter. Its Color
        ' is set directly from a numeric value cast to eTooltipColor.
        Dim SmallButtonTooltip As New SuperTooltipInfo
        SmallButtonTooltip.Color = CType(18, eTooltipColor)
        SmallButtonTooltip.HeaderText = langStr(703)
        SmallButtonTooltip.BodyText = langStr(704)

        ' The window caption buttons take their images from SWColorScheme, not from rm. Minimize,
        ' maximize and close get a plain Tooltip string instead of a super tooltip.
        btnHelp.Image = SWColorScheme.imgHelp
        SuperTooltip1.SetSuperTooltip(btnHelp, SmallButtonTooltip)

        btnMinimize.Image = SWColorScheme.imgMinimize

        ' Minimize, maximize, restore and close use four consecutive indices: 3006, 3007, 3008 and
        ' 3009.
        btnMinimize.Tooltip = langStr(3006)

        ' The image and tooltip depend on the window state at the moment of the call. A maximized
        ' form gets the restore image and 3008; a normal or minimized form gets the maximize image
        ' and 3007.
        If Me.WindowState = FormWindowState.Maximized Then
            btnMaximize.Image = SWColorScheme.imgRestore
            btnMaximize.Tooltip = langStr(3008)
        Else
            btnMaximize.Image = SWColorScheme.imgMaximize
            btnMaximize.Tooltip = langStr(3007)
        End If

        ' The close button's tooltip is the last of the four consecutive caption-button strings.
        btnClose.Image = SWColorScheme.imgClose
        btnClose.Tooltip = langStr(3009)

        '***************************************
        '	Start
        '***************************************
        Dim openTI As New SuperTooltipInfo
        ' btnOpen gets its tooltip here, before its caption and image are assigned further down.
        ' The order makes no difference, because the tooltip is registered per control.
        SetTooltipFooter(openTI)
        openTI.HeaderText = langStr(705)
        openTI.BodyText = langStr(481)
        SuperTooltip1.SetSuperTooltip(btnOpen, openTI)

        ' The save tooltip pairs 706 with 707. btnSave also gets its image here and again where
        ' its caption is set below, so both assignments give it the Save resource.
        Dim sveTI As New SuperTooltipInfo
        SetTooltipFooter(sveTI)
        sveTI.HeaderText = langStr(706)
        sveTI.BodyText = langStr(707)
        btnSave.Image = objDPIHelper.GetImageResource(rm, "Save", False)
        SuperTooltip1.SetSuperTooltip(btnSave, sveTI)

        btnOpenMain.Text = langStr(708)
        btnOpenMain.Image = objDPIHelper.GetImageResource(rm, "Open", False)
        ' btnOpenMain gets a separate info object with the same 705/481 pair as btnOpen, so both
        ' open commands show identical tooltip text.
        Dim openTI2 As New SuperTooltipInfo
        SetTooltipFooter(openTI2)
        openTI2.HeaderText = langStr(705)
        openTI2.BodyText = langStr(481)
        SuperTooltip1.SetSuperTooltip(btnOpenMain, openTI2)

        btnSaveMain.Text = langStr(709)
        btnSaveMain.Image = objDPIHelper.GetImageResource(rm, "Save", False)
        ' In the same way, btnSaveMain copies btnSave's 706/707 pair into a new object of its own.
        Dim sveTI2 As New SuperTooltipInfo
        SetTooltipFooter(sveTI2)
        sveTI2.HeaderText = langStr(706)
        sveTI2.BodyText = langStr(707)
        SuperTooltip1.SetSuperTooltip(btnSaveMain, sveTI2)
        btnSaveAs.Text = langStr(710)
        btnSaveAs.Image = objDPIHelper.GetImageResource(rm, "I_SaveAs", False)
        ' Save As is the one entry in this group whose header (346) is not its caption index
        ' (710).
        Dim sveTI3 As New SuperTooltipInfo
        SetTooltipFooter(sveTI3)
        sveTI3.HeaderText = langStr(346)
        sveTI3.BodyText = langStr(712)
        SuperTooltip1.SetSuperTooltip(btnSaveAs, sveTI3)
        btnOptions.Text = langStr(713)
        btnOptions.Image = objDPIHelper.GetImageResource(rm, "Options", False)
        ' Options has caption 713 and tooltip pair 714/715, continuing the run of indices from
        ' 705.
        Dim soptTI As New SuperTooltipInfo
        SetTooltipFooter(soptTI)
        soptTI.HeaderText = langStr(714)
        soptTI.BodyText = langStr(715)
        SuperTooltip1.SetSuperTooltip(btnOptions, soptTI)

        ' The short captions for btnOpen and btnSave (1026, 1027) differ from the longer ones used
        ' on the main menu entries (708, 709).
        btnOpen.Text = langStr(1026) ' Open
        btnOpen.Image = objDPIHelper.GetImageResource(rm, "Open", False)
        btnSave.Text = langStr(1027) ' Save
        btnSave.Image = objDPIHelper.GetImageResource(rm, "Save", False)
        ' btnStart is cast to ButtonItem so its Text can be set, as with the ribbon tabs at the
        ' top.
        DirectCast(btnStart, ButtonItem).Text = langStr(414)
        ' Recent documents
        lblRecentDocuments.Text = "<b>" & langStr(957) & "</b>"
        btnPrint.Text = langStr(958) ' Print
        btnPrint.Image = objDPIHelper.GetImageResource(rm, "Print", False)
        lblPrintMenu.Text = langStr(959)
        ' The fixed 170-pixel width of the popup description is multiplied by scaleFactor and
        ' turned into text for the markup. With a factor of 1.5 this gives "255". CInt rounds
        ' halves to the even number, so with a factor of 1.25 the value 212.5 becomes "212".
        Dim PopupWidth As String = CInt(170 * scaleFactor).ToString
        ' This builds a bold title with "..." after it, followed by a div with a fixed padding and
        ' the computed width that holds the description. With a width of 255 the div reads
        ' width="255", and the description wraps at that width.
        btnPrintSub.Text = "<b>" & langStr(958) & "...</b><div padding=""0,0,2,0"" width=""" & PopupWidth & """>" & langStr(960) & "</div>" ' Print...
        btnPrintSub.Image = objDPIHelper.GetImageResource(rm, "Print", False)
        ' Print preview and page setup use the same markup and width, each pairing a title index
        ' with the next index as its description (961/962, 963/964).
        btnPrintPreview.Text = "<b>" & langStr(961) & "</b><div padding=""0,0,2,0"" width=""" & PopupWidth & """>" & langStr(962) & "</div>" ' Print preview
        btnPrintPreview.Image = objDPIHelper.GetImageResource(rm, "Print_Preview", False)
        btnPageSetup.Text = "<b>" & langStr(963) & "</b><div padding=""0,0,2,0"" width=""" & PopupWidth & """>" & langStr(964) & "</div>" ' Page setup
        btnPageSetup.Image = objDPIHelper.GetImageResource(rm, "Page_Setup", False)
        btnExit.Text = langStr(965) ' Exit
        btnExit.Image = objDPIHelper.GetImageResource(rm, "Exit", False)

        ' The current container size is copied so that only its width is replaced and its height
        ' is kept.
        Dim ItemContainerSize As Size = Me.ItemContainerPrint.Size
        ' CurrentLanguage is compared with '=' against "japanese" and "chinese" as written. Those
        ' two get 340 base pixels; every other value gets 280. With scaleFactor 1.5 that is 510 or
        ' 420 pixels.
        If cwLanguage.clsLanguage.CurrentLanguage = "japanese" Or cwLanguage.clsLanguage.CurrentLanguage = "chinese" Then
            ItemContainerSize.Width = CInt(340 * scaleFactor)
        Else
            ItemContainerSize.Width = CInt(280 * scaleFactor)
        End If
        ' Only MinimumSize is set; the container can still grow beyond this width.
        Me.ItemContainerPrint.MinimumSize = ItemContainerSize

        '***************************************
        '   Compare dialog
        '***************************************
        barCompare.Text = langStr(629)
        ' The results list must already have at least three columns, or Columns(2) throws.
        lvResults.Columns(0).Text = langStr(1056)
        lvResults.Columns(1).Text = langStr(1057)
        lvResults.Columns(2).Text = langStr(1005)

        '***************************************
        '   Dockable Window Bars
        '***************************************
        ' Translate Text
        barProperties.Text = langStr(167)
        ' Each dock bar gets its caption and then its images from the same rm and objDPIHelper
        ' used for the ribbon buttons.
        barProperties.SetBarImages(rm, objDPIHelper)
        barFilters.Text = langStr(623)
        barFilters.SetBarImages(rm, objDPIHelper)
        barProgress.Text = langStr(1133)
        barProgress.SetBarImages(rm, objDPIHelper)

        ' Dockable Windows
        DirectCast(DockContainerItemProperties, BaseItem).Text = langStr(167)
        DirectCast(DockContainerItemFilters, BaseItem).Text = langStr(623)
        DirectCast(DockContainerItemProgress, BaseItem).Text = langStr(1133)

        '***************************************
        '   messages tree view
        '***************************************
        tvProgress.Columns(0).Text = langStr(1363)
        ' tvProgress needs at least five columns. Column 0 shares index 1363 with the rbMessages
        ' panel title.
        tvProgress.Columns(1).Text = langStr(508)
        tvProgress.Columns(2).Text = langStr(1364)
        tvProgress.Columns(3).Text = langStr(1382)
        tvProgress.Columns(4).Text = langStr(1383)

        '***************************************
        '       context menu for update bar
        '***************************************
        mnuSaveText.Text = langStr(1101)
        ' The context menu entries use 1101 and then the run 1376 to 1379, one index for each
        ' item.
        mnuOpenItem.Text = langStr(1376)
        mnuRemoveFromList.Text = langStr(1377)
        mnuShowAll.Text = langStr(1378)
        mnuShowCurrent.Text = langStr(1379)

    End Sub

End Class
