' Fills in the visible text, tooltips and button images of the options form from the language
' tables, then tunes a few layout values for the active language. TranslateForm returns nothing
' and works only by changing the form's controls, so it has to run after the designer code has
' created them. Text comes from langStr by numeric id, and some calls also pass AppName,
' ShortAppName or CADSystemName. Images come from objDPIHelper.GetImageResource using the resource
' manager rm held elsewhere in the class. After the plain captions, a Select Case on the current
' language sets the clickable range of the EULA link and the form width, and for French it moves
' the folder path text boxes. The category buttons on the left then get SuperTooltip headers,
' bodies and images.
#Region "Imports"

Imports DevComponents.DotNetBar
Imports cwLanguage.clsLanguage
Imports cwSetupWizardGUI.clsSetupWizard

#End Region

Partial Public Class frmOptions
    Inherits DevComponents.DotNetBar.Office2007Form

    ''' <summary>
    ''' Sets every caption, tooltip, column header and image on the form in one pass, working only
    ''' through side effects on controls. Each control is assigned independently of the others.
    ''' Calling it again simply overwrites the same properties, and the one exception is the French
    ''' layout shift, which moves text boxes relative to where they already stand.
    ''' </summary>
    Private Sub TranslateForm()

        ' Id 369 is also given AppName, so the title bar text depends on the running application's
        ' name as well as on the language.
        Me.Text = langStr(369, AppName)

        ' Scratch buffer for strings that need the ProStep to Prostep substitution before they are
        ' shown. It is overwritten before each use, so its initial empty value is never displayed.
        Dim strLang As String = String.Empty
        '*************************************************************************
        'Categories
        '*************************************************************************
        btnGeneral.Text = langStr(817)
        ' Category button captions. These same buttons get their SuperTooltip and, for most of
        ' them, their image in the tooltip blocks near the end of the method.
        btnIDFImport.Text = langStr(818)
        btnIDFExport.Text = langStr(819)
        btnPADSImport.Text = langStr(820)
        btnPADSExport.Text = langStr(1240)
        strLang = langStr(1300)
        ' String.Replace with two strings is ordinal and case-sensitive, so only the exact
        ' spelling "ProStep" changes; for example "ProStep Options" becomes "Prostep Options",
        ' while "PROSTEP" or a text without the word passes through unchanged.
        strLang = strLang.Replace("ProStep", "Prostep")
        btnProStep.Text = strLang
        btnCollaborationOptions.Text = langStr(3115)
        btnSolidWorks.Text = langStr(1128)
        btnSWExport.Text = langStr(1129)
        btnModels.Text = langStr(821)
        btnFeatures.Text = langStr(822)
        btnWarnings.Text = langStr(823)
        btnCompare.Text = langStr(629)
        btnLibrary.Text = langStr(628)
        btnThermal.Text = langStr(1679)
        btnPDM.Text = langStr(1212)
        btnDatabase.Text = langStr(859)
        btnResources.Text = langStr(825)
        '*************************************************************************
        'Setup Wizard
        '*************************************************************************
        gpSetup.Text = langStr(1718) & ": "
        lblWizard.Text = langStr(1719)
        lblWizard2.Text = langStr(1720)
        ' The ellipsis is added in code rather than taken from the table, so it looks the same in
        ' every language.
        btnShowWizard.Text = langStr(1721) & "..."
        '*************************************************************************
        'General:
        '*************************************************************************
        gbGeneral.Text = langStr(969) & ": "
        ' Colons and trailing spaces are appended here rather than stored in the table, so a
        ' translated string that already ends in a colon would show two.
        lblDisplayUnits.Text = langStr(827) & ":"

        gbFilters.Text = langStr(2155) & ":"
        chkApplyFilters.Text = langStr(2154)
        lblFiltersFile.Text = langStr(2153) & ":"
        OpenFile_CW_lite.Text = langStr(2320)
        ' Images are loaded during translation as well, so this bitmap goes through the DPI helper
        ' together with the others instead of coming from the designer.
        btnBrowseFiltersFile.Image = objDPIHelper.GetImageResource(rm, "I_CWOpenFilters", cwDPIHelper.enumImageType.Bitmap)

        '*************************************************************************
        'Tree Options:
        '*************************************************************************
        gpTree.Text = langStr(1652) & ": "
        lblTreeSortOrder.Text = langStr(1653) & ": "
        lblShowComponents.Text = langStr(1655) & ": "
        lblNameFirstPart.Text = langStr(1656) & ": "
        ' Id 854 is also used for lblDelimiter in the database section, so editing that table
        ' entry changes both labels.
        lblNameDelimiter.Text = langStr(854)
        lblNameSecondPart.Text = langStr(1657) & ": "

        '*************************************************************************
        'Preview Options:
        '*************************************************************************
        gbPreview.Text = langStr(1658) & ": "
        chkZoomRotation.Text = langStr(1713)
        chkMoveHoles.Text = langStr(1524)

        '*************************************************************************
        'IDF Read Options:
        '*************************************************************************
        lblIDFRead.Text = langStr(1107)
        rdNameOnly.Text = langStr(1108)
        rdNameNumber.Text = langStr(1109)

        gpIDFEncode.Text = langStr(1137) & ": "
        ' "ASCII" and the code page names in parentheses are literals; only the descriptive words
        ' come from the table, so the encoding names stay the same in every language.
        rbASCIIIDF.Text = "ASCII"
        rbJISIDF.Text = langStr(1135) & " (Shift_JIS)"
        rbEuropeIDF.Text = langStr(1136) & " (Windows 1252)"
        ' Id 1138 is shared by chkSwapName, chkSwapPADS and chkSwapPADSExport, so the three check
        ' boxes always show identical text.
        chkSwapName.Text = langStr(1138)

        '*************************************************************************
        'IDF Export Options:
        '*************************************************************************
        gbRotations.Text = langStr(830)
        lblReverse.Text = langStr(831)

        gpGeneral.Text = langStr(832)
        lblExportUnits.Text = langStr(833)
        lblDecimalPlaces.Text = langStr(834)
        lblExportDelimiter.Text = langStr(835)
        lblBlankFilename.Text = langStr(836)

        gpHoleExport.Text = langStr(837) & ":"
        lblHoleType.Text = langStr(838)
        lblHoleOwner.Text = langStr(839)

        ' The PADS encoding group uses the same ids 1135 and 1136 and the same literal code page
        ' names as the IDF encoding group above.
        gpPADSEncode.Text = langStr(1134) & ": "
        rbASCII.Text = "ASCII"
        rbJIS.Text = langStr(1135) & " (Shift_JIS)"
        rbEurope.Text = langStr(1136) & " (Windows 1252)"
        lblPADSPrefix.Text = langStr(840)
        chkSwapPADS.Text = langStr(1138)
        chkViaMultipleLayer.Text = langStr(2408)
        chkIgnoreDecal.Text = langStr(2502)
        lblPADSUnits.Text = langStr(1241)
        chkSwapPADSExport.Text = langStr(1138)

        ' The Prostep captions for EDMD use the same fetch-then-Replace pattern through strLang.
        ' Each string is fetched into the buffer and then rewritten before it is assigned.
        strLang = langStr(1333)
        strLang = strLang.Replace("ProStep", "Prostep")
        chkUseEDMD.Text = strLang
        strLang = langStr(1352)
        strLang = strLang.Replace("ProStep", "Prostep")
        lblEDMDUnits.Text = strLang
        ' Reuses id 835, the same delimiter text shown by lblExportDelimiter in the IDF export
        ' group.
        lblEDMDDelimiter.Text = langStr(835)

        strLang = langStr(1301)
        strLang = strLang.Replace("ProStep", "Prostep")
        lblProStepVersion.Text = strLang

        strLang = langStr(1307)
        strLang = strLang.Replace("ProStep", "Prostep")
        chkOpenProStepAutomatically.Text = strLang
        '*************************************************************************
        'SolidWorks:
        '*************************************************************************
        chkNewDateFormat.Text = langStr(2801)
        chkParentChildAssociation.Text = langStr(3018)

        chkCollaborationOptionUIPage.Text = langStr(3108)
        chkSync.Text = langStr(1415)
        lblSharedfolder.Text = langStr(1303)
        chkEmailBased.Text = langStr(1304)
        lblReceiverEmail.Text = langStr(1306)
        chkAnimate.Text = langStr(1369)
        chkEDMDRotation.Text = langStr(1422)
        chkChangeInSW.Text = langStr(1423)

        gpFileFormat.Text = langStr(1673) & ": "
        ' The file extension is a literal and only the description in parentheses is translated.
        rbIDX.Text = "*.idx (" & langStr(1675) & ")"
        rbIDZ.Text = "*.idz (" & langStr(1674) & ")"

        gpChangeFiles.Text = langStr(1676) & ": "
        rbCreateNew.Text = langStr(1677)
        rbAddtoFile.Text = langStr(1678)

        IncludeExcludeCollabSpaces.Text = langStr(284)
        CollabSpacesNames.Text = langStr(3126)
        lblSearch.Text = langStr(3128)

        chkShowCreation.Text = langStr(841)
        chkConstrainGeometry.Text = langStr(842)
        chkFixComponents.Text = langStr(843)
        chkSetConfigurationToPart.Text = langStr(844)
        chkSetInstanceSpecificConfiguration.Text = langStr(2728)
        chkAddCWX.Text = langStr(1219)

        chkSaveProperties.Text = langStr(845)
        lblPropPackageName.Text = langStr(807) & ":"
        lblPropPartNumber.Text = langStr(286) & ":"
        lblPropCptHeight.Text = langStr(813) & ":"

        chkUseTemplates.Text = langStr(847)
        lblPartTemplate.Text = langStr(848) & ":"
        lblAssemblyTemplate.Text = langStr(849) & ":"

        lblTree.Text = langStr(850)
        lblKeepIn.Text = langStr(851)
        lblZeroHeight.Text = langStr(852)

        btnPartTempBrowse.Image = objDPIHelper.GetImageResource(rm, "SW_Part", cwDPIHelper.enumImageType.Bitmap)
        btnAssemTempBrowse.Image = objDPIHelper.GetImageResource(rm, "SW_Assy", cwDPIHelper.enumImageType.Bitmap)
        ' These two browse buttons use the plain ToolTip1 component. The category buttons further
        ' down use SuperTooltip1 instead, which shows a header and a body.
        ToolTip1.SetToolTip(btnPartTempBrowse, langStr(1009))
        ToolTip1.SetToolTip(btnAssemTempBrowse, langStr(1010))

        lblExtrudes.Text = langStr(1525) & ":"
        gpConductiveLayers.Text = langStr(1568) & ":"
        rdoFull.Text = langStr(1566)
        rdoTopBottom.Text = langStr(1567)
        chkCreateTeardrops.Text = langStr(1569)
        chkViaHoles.Text = langStr(1570)

        chkSaveTo3dexperience.Text = langStr(2908)

        '*************************************************************************
        'Features:
        '*************************************************************************
        chkUseConfigNames.Text = langStr(1011)

        '*************************************************************************
        'Warnings:
        '*************************************************************************
        gbFacePrompt.Text = langStr(1124)
        rbDontPrompt.Text = langStr(1125)
        rbPromptFace.Text = langStr(1126)

        gbExport.Text = langStr(1116) & ":"
        rbIgnore.Text = langStr(1117)
        rbUseEdges.Text = langStr(1118)
        rbPrompt.Text = langStr(1126)

        '*************************************************************************
        'Long Running Process
        '*************************************************************************
        gbExportWizard.Text = langStr(1722) & ": "
        chkFeatureNameWarn.Text = langStr(1723)
        lblUCSName.Text = langStr(1211)

        '*************************************************************************
        'Database:
        '*************************************************************************

        chkIgnoreBelowBoard.Text = langStr(1920)
        chkIgnoreWithoutRefDes.Text = langStr(2712)
        ' ShortAppName is passed into id 370, and a trailing space, not a colon, is added to this
        ' group caption.
        gbNameNewParts.Text = langStr(370, ShortAppName) & " "
        lblFirstPart.Text = langStr(853)
        lblDelimiter.Text = langStr(854)
        lblSecondPart.Text = langStr(855)
        lblRemove.Text = langStr(856)

        gbOrientation.Text = langStr(857)
        lblOrientation.Text = langStr(815) & ":"

        gbFolders.Text = langStr(371, ShortAppName) & " "
        lblScheme.Text = langStr(858)
        lblDatabase.Text = langStr(859) & ":"
        lblComponents.Text = langStr(581) & ":"
        lblBoards.Text = langStr(578) & ":"
        lblOutlines.Text = langStr(624) & ":"
        lblDecals.Text = langStr(2110) & ":"

        lblAssymodels.Text = langStr(2149) & ":"
        lblFilters.Text = langStr(2152) & ":"
        lblAdminlocation.Text = langStr(2311) & ":"
        gbAdminFileName.Text = langStr(2312) & ":"

        ' Images for the database folder buttons. Most of them reuse the same "I_Folder" resource
        ' and differ only in their tooltip.
        btnAdd.Image = objDPIHelper.GetImageResource(rm, "I_CWAdd", cwDPIHelper.enumImageType.Bitmap)
        btnDelete.Image = objDPIHelper.GetImageResource(rm, "Delete", cwDPIHelper.enumImageType.Bitmap)
        btnOpenDatabase.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        btnOpenComponents.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        btnOpenBoardPart.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        btnOpenOutlines.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        btnBrowseFiltersFolder.Image = objDPIHelper.GetImageResource(rm, "I_CWOpenFilters", cwDPIHelper.enumImageType.Bitmap)
        btnOpenAssyModels.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        btnOpenDecals.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)
        ' btnLibrary and btnModels get their images here. Their tooltip blocks further down set
        ' only the tooltip, so removing these two lines would leave both category buttons with no
        ' image.
        btnLibrary.Image = objDPIHelper.GetImageResource(rm, "I_Library", cwDPIHelper.enumImageType.Bitmap)
        btnModels.Image = objDPIHelper.GetImageResource(rm, "I_Model", cwDPIHelper.enumImageType.Bitmap)
        btnAdminLocation.Image = objDPIHelper.GetImageResource(rm, "I_Folder", cwDPIHelper.enumImageType.Bitmap)

        ' Folder and add/delete tooltips use ToolTip1, and each button's tooltip text is a
        ' separate table id.
        ToolTip1.SetToolTip(btnAdd, langStr(998))
        ToolTip1.SetToolTip(btnDelete, langStr(999))
        ToolTip1.SetToolTip(btnOpenDatabase, langStr(1000))
        ToolTip1.SetToolTip(btnOpenComponents, langStr(1001))
        ToolTip1.SetToolTip(btnOpenBoardPart, langStr(1002))
        ToolTip1.SetToolTip(btnOpenOutlines, langStr(1003))
        ToolTip1.SetToolTip(btnBrowseFiltersFolder, langStr(2148))
        ToolTip1.SetToolTip(btnOpenAssyModels, langStr(2150))
        ToolTip1.SetToolTip(btnOpenDecals, langStr(2151))
        ToolTip1.SetToolTip(btnAdminLocation, langStr(2321))
        '*************************************************************************
        'Library Colours:
        '*************************************************************************
        lvColours.Columns(0).Text = langStr(860)
        lvColours.Columns(1).Text = langStr(861)
        lvColours.Columns(2).Text = langStr(622)
        lvColours.Columns(3).Text = langStr(862)

        gpPreview.Text = langStr(863)
        lblPreviewColour.Text = langStr(864)
        lblPreviewTrans.Text = langStr(865)
        gpModel.Text = langStr(866)
        lblModelColour.Text = langStr(867)
        lblModelTrans.Text = langStr(868)
        lblCADFeature.Text = langStr(869)
        gpColour.Text = langStr(870)
        rdColourByName.Text = langStr(871)
        rdColourByNumber.Text = langStr(872)

        ' Reuses id 823, the same text as the Warnings category button caption.
        gbWarnings.Text = langStr(823) & ": "
        lblWarnings.Text = langStr(372, ShortAppName) & " "
        lblNewComponents.Text = langStr(873)
        lblDrilledHoles.Text = langStr(874)
        lblKeepout.Text = langStr(875)
        lblTraces.Text = langStr(592)
        lblPads.Text = langStr(593)
        lblFilledAreas.Text = langStr(594)
        lblNotes.Text = langStr(595)

        gbPrompt.Text = langStr(876) & ": "
        chkBoardSave.Text = langStr(877)
        chkComponentSave.Text = langStr(878)

        '*************************************************************************
        'Long Running Processes Display:
        '*************************************************************************
        gpProgressOptions.Text = langStr(1229) & ": "
        rbShowAll.Text = langStr(1230)
        rbShowWarnings.Text = langStr(1231)
        chkPromptOnError.Text = langStr(1232)

        '*************************************************************************
        'Library Matching:
        '*************************************************************************
        lblLibraryMatch.Text = langStr(879)
        lblLibDelimiter.Text = langStr(1053)

        '*************************************************************************
        'Other Options:
        '*************************************************************************
        chkDBIntegrity.Text = langStr(880)
        chkShowOffsets.Text = langStr(1210)
        chkAddOnExport.Text = langStr(1239)
        chkVerifyComponents.Text = langStr(2111)

        lblLibOverwrite.Text = langStr(1213) & ": "
        rdAlwaysOverwrite.Text = langStr(1214)
        rdNeverOverwrite.Text = langStr(1215)
        rdPromptOverwrite.Text = langStr(1216)

        '*************************************************************************
        'Database:
        '*************************************************************************
        chkUseEnterprise.Text = langStr(1139)
        lblEnterpriseVault.Text = langStr(1140) & ":"
        lblSQLInstructions.Text = langStr(886)
        lblSeeHelp.Text = langStr(887)

        rdUseAccess.Text = langStr(888)
        rdUseSQLServer.Text = langStr(889)
        lblServerName.Text = langStr(890) & ":"
        chkSQLWinAuth.Text = langStr(891)
        lblSQLUsername.Text = langStr(892) & ":"
        lblSQLPassword.Text = langStr(893) & ":"
        btnSQLTest.Text = langStr(894)

        '*************************************************************************
        'About:
        '*************************************************************************
        Dim myFI As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetCallingAssembly().Location)

        gpAbout.Text = langStr(374, AppName)
        lblDescription.Text = langStr(373, ShortAppName, CADSystemName)
        lblCopyRight.Text = myFI.LegalCopyright & " " & langStr(2166, False)
        Dim strSwMinor As String = GetSWMinorVersion()
        ' No separator is inserted between the major part and the text from GetSWMinorVersion, so
        ' any dot or space must come from that function. For example, a major part of 30 followed
        ' by ".5" gives "<label> 30.5".
        lblVersion.Text = langStr(897) & " " & myFI.FileMajorPart & strSwMinor

        lblCopyrightWarn.Text = langStr(898)
        lblEULA.Text = langStr(899)


        ' Each case compares the language name as a literal, so a key must match the string
        ' CurrentLanguage returns character for character, for example "portugese-brazilian"
        ' exactly as written. Any name not listed falls through to Case Else.
        Select Case cwLanguage.clsLanguage.CurrentLanguage
            Case "german"
                ' LinkArea(start, length) marks which characters of lblEULA's translated text are
                ' clickable. Here that is 26 characters starting at index 41, so characters 41
                ' through 66. Editing string 899 for a language requires updating its numbers
                ' here.
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(41, 26)
                ' Every branch sets the form width to 660 except Spanish, which uses 680.
                Width = 660
            Case "french"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(76, 26)
                Dim iDiff As Integer
                Dim iLeft As Integer
                ' iLeft must be captured before Left changes, because iDiff is measured from it.
                ' The box is placed 5 pixels right of its label and shrunk by the same amount so
                ' its right edge stays put. For example, Left 150 and Width 300 with a label Right
                ' of 170 gives Left 175, iDiff 25, Width 275, and the right edge stays at 450.
                iLeft = txtAssymodels.Left
                txtAssymodels.Left = lblAssymodels.Right + 5
                iDiff = txtAssymodels.Left - iLeft
                txtAssymodels.Width = txtAssymodels.Width - iDiff

                ' The other path boxes take the new Left of txtAssymodels and shrink by the same
                ' iDiff. Their right edges stay fixed only if they started at the same Left as
                ' txtAssymodels. If the label is narrower than that gap, iDiff is negative and the
                ' boxes move left and widen.
                txtFiltersFolderPath.Left = txtAssymodels.Left
                txtFiltersFolderPath.Width = txtFiltersFolderPath.Width - iDiff

                txtDecalsPath.Left = txtAssymodels.Left
                txtDecalsPath.Width = txtDecalsPath.Width - iDiff

                txtOutlinesPath.Left = txtAssymodels.Left
                txtOutlinesPath.Width = txtOutlinesPath.Width - iDiff

                txtBoardPath.Left = txtAssymodels.Left
                txtBoardPath.Width = txtBoardPath.Width - iDiff

                txtComponentPath.Left = txtAssymodels.Left
                txtComponentPath.Width = txtComponentPath.Width - iDiff

                txtDatabasePath.Left = txtAssymodels.Left
                txtDatabasePath.Width = txtDatabasePath.Width - iDiff
                Width = 660
            Case "italian"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(47, 42)
                Width = 660
            Case "spanish"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(73, 39)
                Width = 680
            Case "japanese"
                ' A start index of 0 makes the link begin at the first character of the translated
                ' text for these languages.
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 38)
                Width = 660
            Case "russian"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 95)
                Width = 660
            Case "chinese"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 19)
                Width = 660
            Case "chinese-simplified"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 18)
                Width = 660
            Case "korean"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 36)
                Width = 660
            Case "czech"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(47, 39)
                Width = 660
            Case "polish"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(0, 91)
                Width = 660
            Case "portugese-brazilian"
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(56, 36)
                Width = 660
            Case Else
                ' Used for English and for any language name not matched above.
                lblEULA.LinkArea = New System.Windows.Forms.LinkArea(48, 26)
                Width = 660
        End Select
        ' These captions are set after the language switch, but nothing in the switch depends on
        ' them, so their position in the method does not affect layout.
        lblCompare.Text = langStr(1093)
        rdIncluded.Text = langStr(1094)
        rdExcluded.Text = langStr(1095)
        btnResetAll.Text = langStr(902)
        btnReset.Text = langStr(966)
        btnResetFolders.Text = langStr(967)
        btnResetFeatures.Text = langStr(968)
        btnResetThermalProperties.Text = langStr(1711)

        'Load and Save settings
        btnSettings.Text = langStr(2112)
        btnLoadSettings.Text = langStr(2113)
        btnSaveSettings.Text = langStr(2114)

        btnOK.Text = langStr(724)
        btnCancel.Text = langStr(719)


        '''''''''''''''Item1Tooltips'''''''''''''''
        '*************************************************************************
        'General tooltip
        '*************************************************************************
        Dim TTGeneral As SuperTooltipInfo = New SuperTooltipInfo
        ' Each category block builds a new SuperTooltipInfo, sets it yellow, fills the header and
        ' body from the table, loads the button's image and attaches the tooltip through
        ' SuperTooltip1. Only the ids and the image name change from block to block.
        TTGeneral.Color = eTooltipColor.Yellow
        TTGeneral.HeaderText = langStr(969)
        TTGeneral.BodyText = langStr(970)
        btnGeneral.Image = objDPIHelper.GetImageResource(rm, "I_CWChip", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnGeneral, TTGeneral)

        '*************************************************************************
        'IDF Import tooltip
        '*************************************************************************
        Dim TTIDFImport As SuperTooltipInfo = New SuperTooltipInfo
        TTIDFImport.Color = eTooltipColor.Yellow
        TTIDFImport.HeaderText = langStr(971)
        TTIDFImport.BodyText = langStr(972)
        btnIDFImport.Image = objDPIHelper.GetImageResource(rm, "Open", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnIDFImport, TTIDFImport)

        '*************************************************************************
        'IDF Export tooltip
        '*************************************************************************
        Dim TTIDFExport As SuperTooltipInfo = New SuperTooltipInfo
        TTIDFExport.Color = eTooltipColor.Yellow
        TTIDFExport.HeaderText = langStr(973)
        TTIDFExport.BodyText = langStr(974)
        btnIDFExport.Image = objDPIHelper.GetImageResource(rm, "Save", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnIDFExport, TTIDFExport)

        '*************************************************************************
        'PADS Import tooltip
        '*************************************************************************
        Dim TTPADSImport As SuperTooltipInfo = New SuperTooltipInfo
        TTPADSImport.Color = eTooltipColor.Yellow
        TTPADSImport.HeaderText = langStr(975)
        TTPADSImport.BodyText = langStr(976)
        btnPADSImport.Image = objDPIHelper.GetImageResource(rm, "Open", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnPADSImport, TTPADSImport)

        '*************************************************************************
        'PADS Export tooltip
        '*************************************************************************
        Dim TTPADSExport As SuperTooltipInfo = New SuperTooltipInfo
        TTPADSExport.Color = eTooltipColor.Yellow
        TTPADSExport.HeaderText = langStr(1242)
        TTPADSExport.BodyText = langStr(1243)
        btnPADSExport.Image = objDPIHelper.GetImageResource(rm, "Save", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnPADSExport, TTPADSExport)

        '*************************************************************************
        'ProStep tooltip
        '*************************************************************************
        Dim TTProStep As SuperTooltipInfo = New SuperTooltipInfo
        TTProStep.Color = eTooltipColor.Yellow
        ' The Prostep tooltip runs both its header and its body through the same Replace used for
        ' the captions, so the spelling matches btnProStep's text.
        strLang = langStr(1311)
        strLang = strLang.Replace("ProStep", "Prostep")
        TTProStep.HeaderText = strLang
        strLang = langStr(1312)
        strLang = strLang.Replace("ProStep", "Prostep")
        TTProStep.BodyText = strLang

        btnProStep.Image = objDPIHelper.GetImageResource(rm, "I_CWEDMD", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnProStep, TTProStep)

        '*************************************************************************
        'Collaboration option
        '*************************************************************************
        Dim TTCollaborationOption As SuperTooltipInfo = New SuperTooltipInfo
        TTCollaborationOption.Color = eTooltipColor.Yellow
        TTCollaborationOption.HeaderText = langStr(3116)
        TTCollaborationOption.BodyText = langStr(3117)

        btnCollaborationOptions.Image = objDPIHelper.GetImageResource(rm, "I_CWCollaborationOptions", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnCollaborationOptions, TTCollaborationOption)

        '*************************************************************************
        'SolidWorks import tooltip
        '*************************************************************************
        Dim TTSWIDF As SuperTooltipInfo = New SuperTooltipInfo
        TTSWIDF.Color = eTooltipColor.Yellow
        TTSWIDF.HeaderText = langStr(1130)
        TTSWIDF.BodyText = langStr(978)
        btnSolidWorks.Image = objDPIHelper.GetImageResource(rm, "i_cwtosw", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnSolidWorks, TTSWIDF)

        '*************************************************************************
        'SW Export Options tooltip
        '*************************************************************************
        Dim TTSWExOp As SuperTooltipInfo = New SuperTooltipInfo
        TTSWExOp.Color = eTooltipColor.Yellow
        TTSWExOp.HeaderText = langStr(1131)
        TTSWExOp.BodyText = langStr(1132)
        btnSWExport.Image = objDPIHelper.GetImageResource(rm, "i_cwfromsw", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnSWExport, TTSWExOp)

        '*************************************************************************
        'Models
        '*************************************************************************
        Dim TTModels As SuperTooltipInfo = New SuperTooltipInfo
        TTModels.Color = eTooltipColor.Yellow
        TTModels.HeaderText = langStr(979)
        TTModels.BodyText = langStr(980)
        ' No image is loaded in this block because btnModels already received one in the database
        ' folder section.
        Me.SuperTooltip1.SetSuperTooltip(btnModels, TTModels)


        '*************************************************************************
        'Features tooltip
        '*************************************************************************
        Dim TTFeat As SuperTooltipInfo = New SuperTooltipInfo
        TTFeat.Color = eTooltipColor.Yellow
        TTFeat.HeaderText = langStr(981)
        TTFeat.BodyText = langStr(982)
        btnFeatures.Image = objDPIHelper.GetImageResource(rm, "I_CWColours", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnFeatures, TTFeat)

        '*************************************************************************
        'Warnings tooltip
        '*************************************************************************
        Dim TTWarnings As SuperTooltipInfo = New SuperTooltipInfo
        TTWarnings.Color = eTooltipColor.Yellow
        TTWarnings.HeaderText = langStr(983)
        TTWarnings.BodyText = langStr(984)
        btnWarnings.Image = objDPIHelper.GetImageResource(rm, "I_Warning", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnWarnings, TTWarnings)

        '*************************************************************************
        'Compare tooltip
        '*************************************************************************
        Dim TTCompare As SuperTooltipInfo = New SuperTooltipInfo
        TTCompare.Color = eTooltipColor.Yellow
        TTCompare.HeaderText = langStr(985)
        TTCompare.BodyText = langStr(986)
        btnCompare.Image = objDPIHelper.GetImageResource(rm, "compare", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnCompare, TTCompare)

        '*************************************************************************
        'Library tooltip
        '*************************************************************************
        Dim TTLibrary As SuperTooltipInfo = New SuperTooltipInfo
        TTLibrary.Color = eTooltipColor.Yellow
        TTLibrary.HeaderText = langStr(987)
        TTLibrary.BodyText = langStr(988)
        ' Like btnModels, btnLibrary's image is set earlier in the database section, so this block
        ' only attaches the tooltip.
        Me.SuperTooltip1.SetSuperTooltip(btnLibrary, TTLibrary)

        '*************************************************************************
        'Thermal tooltip
        '*************************************************************************

        Dim TTThermal As SuperTooltipInfo = New SuperTooltipInfo
        TTThermal.Color = eTooltipColor.Yellow
        TTThermal.HeaderText = langStr(1680)
        TTThermal.BodyText = langStr(1681)
        btnThermal.Image = objDPIHelper.GetImageResource(rm, "properties", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnThermal, TTThermal)
        '*************************************************************************
        'PDM:
        '*************************************************************************
        Dim TTPDM As SuperTooltipInfo = New SuperTooltipInfo
        TTPDM.Color = eTooltipColor.Yellow
        TTPDM.HeaderText = langStr(1217)
        TTPDM.BodyText = langStr(1218)
        btnPDM.Image = objDPIHelper.GetImageResource(rm, "I_CWPDM", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnPDM, TTPDM)

        '*************************************************************************
        'Database tooltip
        '*************************************************************************
        Dim TTDB As SuperTooltipInfo = New SuperTooltipInfo
        TTDB.Color = eTooltipColor.Yellow
        TTDB.HeaderText = langStr(989)
        TTDB.BodyText = langStr(990)
        btnDatabase.Image = objDPIHelper.GetImageResource(rm, "I_CWDatabase", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnDatabase, TTDB)

        '*************************************************************************
        'SolidWorks Resources tooltip
        '*************************************************************************
        Dim TTSWResources As SuperTooltipInfo = New SuperTooltipInfo
        TTSWResources.Color = eTooltipColor.Yellow
        ' The header reuses id 825, so the tooltip title matches the btnResources caption.
        TTSWResources.HeaderText = langStr(825)
        TTSWResources.BodyText = langStr(991)
        btnResources.Image = objDPIHelper.GetImageResource(rm, "I_SolidWorksResources", cwDPIHelper.enumImageType.Bitmap)
        Me.SuperTooltip1.SetSuperTooltip(btnResources, TTSWResources)

        ' These two check box captions are set last, after the tooltip blocks. No earlier line
        ' reads them.
        chkBoardProperties.Text = langStr(1714)
        chkComponentProperties.Text = langStr(1715)
    End Sub


End Class
