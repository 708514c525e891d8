' Fills the compare results list view from the results held by a clsCWCompare object. Rows are
' added in a fixed order: layer changes first, then board shape and thickness, then non-plated and
' plated hole counts, then each board outline collection through DisplayKeepoutResults, and last
' every component instance. Each row's Tag is a two-letter prefix plus two indices, written as
' "prefix,index,index", that point back into the result arrays. Obj1View decides which object name
' and which message text each row uses, and the sign of reported offsets. Lengths are converted by
' the DisplayUnits option, and the list is sorted on its first column at the end.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports cwLanguage
Imports cwLanguage.clsLanguage
Imports cw3DXWebClient
Imports cwDPIHelper
Imports cwUDTDEF
Partial Public Class frmCWMain
		Inherits DevComponents.DotNetBar.Office2007RibbonForm
		
		''' <summary>
		''' objCompareIn is read only. Rows are appended to lvResults and never cleared here, so any
		''' earlier contents stay in the list.
		''' </summary>
		Private Sub DisplayCompareResults(ByRef objCompareIn As clsCWCompare)
			
			Dim UnitScale As Double
			Dim sUnits As String
			Dim Obj1 As String
			Dim Obj2 As String
			Dim sMsg As String
			Dim Rotation As Double
			Dim Count As Integer
			Dim bResults As Boolean
			Dim Added As Integer
			Dim Deleted As Integer
			Dim Changed As Integer
			
			' The wait cursor stays on until the final sort has run.
			System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
			bResults = False
			
			' The compare window is shown before it is filled. When nWindows is above 1, the MDI
			' children are tiled vertically so the open views sit side by side.
			Call ShowCompareWindow(True)
			If nWindows > 1 Then
				Me.LayoutMdi(MdiLayout.TileVertical)
			End If
			
			
			Obj1 = objCompareIn.GetobjAName
			Obj2 = objCompareIn.GetobjBName
			' The dock caption and the menu texts are all localized strings with the two object
			' names substituted in. mnuRes1 gets Obj2 and mnuRes2 gets Obj1, which is the reverse
			' of their numbering.
			DockContainerCompare.Text = cwLanguage.clsLanguage.langStr(195, Obj1, Obj2)
			
			
			mnuRes1.Text = cwLanguage.clsLanguage.langStr(1062, Obj2)
			mnuRes2.Text = cwLanguage.clsLanguage.langStr(1062, Obj1)
			
			' The Tag marks the kind of comparison, "CW" or "SW", for whatever reads these menu
			' items later. In the "CW" case the two update items differ only in the order of the
			' names. In the "SW" case both use Obj2 with different strings.
			If objCompareIn.GetCWtoCW = True Then
				mnuUpdate1.Text = cwLanguage.clsLanguage.langStr(196, Obj1, Obj2)
				mnuUpdate1.Tag = "CW"
				mnuUpdate2.Text = cwLanguage.clsLanguage.langStr(196, Obj2, Obj1)
				mnuUpdate2.Tag = "CW"
			Else
				mnuUpdate1.Text = cwLanguage.clsLanguage.langStr(1051, Obj2)
				mnuUpdate1.Tag = "SW"
				mnuUpdate2.Text = cwLanguage.clsLanguage.langStr(1052, Obj2)
				mnuUpdate2.Tag = "SW"
			End If
			'resize columns, 120, 300, Width- (120 + 300)
			lvResults.Columns(0).Width = 120
			' The first two columns are fixed at 120 and 300 pixels, and the third takes the rest
			' of the list width. For example, an 800 pixel wide list gives 800 - 420 = 380.
			lvResults.Columns(1).Width = 300
			lvResults.Columns(2).Width = lvResults.Width - (120 + 300)
			
			' Every length shown below is divided by UnitScale and rounded to 4 decimals. With
			' DisplayUnits 0 the value is shown as stored. Otherwise a height of 0.0016 becomes
			' 0.0016 / 0.0254 = 0.0629921…, which rounds to 0.063.
			If cwOPTDEF.clsOptions.Instance.DisplayUnits = 0 Then
				UnitScale = 1
				' In this branch the unit text has no leading space, while the other branch adds
				' one before it.
				sUnits = langStr(1014) & ". " ' keep a space after the units rep.
			Else
				UnitScale = 0.0254
				sUnits = " " & langStr(1015) & ". "
			End If
			
			Dim k As Integer
			Dim instanceIndex As Integer
			
			' 9/1/2009 Add in all layer Changes
			For k = 0 To objCompareIn.objResults.objECAD.nLayers - 1
				' lv1 and lv2 are declared without New and are only created in their own Case
				' branch, so a layer with any other Changed value adds no row.
				Dim lv1 As ListViewItem
				Dim lv2 As ListViewItem
				
				' The layer's Changed value is matched exactly here, unlike the bit tests used for
				' the board below. A value that combines several flags therefore matches none of
				' these cases.
				Select Case objCompareIn.objResults.objECAD.layers(k).Changed
					
					Case CW_CH_DELETED
						lv1 = New ListViewItem
						lv1.Text = cwLanguage.clsLanguage.langStr(1501)
						
						' The layer type picks both the description string and the icon: 34 for
						' PRIMARY, 33 for PLANE and 35 for any other type. The same mapping is
						' repeated in the added and height branches.
						Select Case objCompareIn.objResults.objECAD.layers(k).type
							Case PRIMARY
								lv1.SubItems.Add(langStr(1589, objCompareIn.objResults.objECAD.layers(k).name))
								lv1.ImageIndex = 34
							Case PLANE
								lv1.SubItems.Add(langStr(1590, objCompareIn.objResults.objECAD.layers(k).name))
								lv1.ImageIndex = 33
							Case Else
								lv1.SubItems.Add(langStr(1591, objCompareIn.objResults.objECAD.layers(k).name))
								lv1.ImageIndex = 35
						End Select
						' Obj1View swaps the message used for a deleted layer. Strings 1592 and
						' 1593 trade places with the added case below, and the name shown is Obj2
						' or Obj1 to match.
						If Obj1View Then
							lv1.SubItems.Add(langStr(1592, objCompareIn.objResults.objECAD.layers(k).name, Obj2))
						Else
							lv1.SubItems.Add(langStr(1593, objCompareIn.objResults.objECAD.layers(k).name, Obj1))
						End If
						' The Tag keeps the layer index. For example, layer 5 gives "LY,5,0".
						lv1.Tag = "LY," & k & ",0"
						lv1.ToolTipText = lv1.Text & ": " & sMsg
						lvResults.Items.Add(lv1)
						bResults = True
					Case CW_CH_ADDED
						lv2 = New ListViewItem
						lv2.Text = cwLanguage.clsLanguage.langStr(1501)
						
						Select Case objCompareIn.objResults.objECAD.layers(k).type
							Case PRIMARY
								lv2.SubItems.Add(langStr(1589, objCompareIn.objResults.objECAD.layers(k).name))
								lv2.ImageIndex = 34
							Case PLANE
								lv2.SubItems.Add(langStr(1590, objCompareIn.objResults.objECAD.layers(k).name))
								lv2.ImageIndex = 33
							Case Else
								lv2.SubItems.Add(langStr(1591, objCompareIn.objResults.objECAD.layers(k).name))
								lv2.ImageIndex = 35
						End Select
						' This is the mirror of the deleted branch: 1593 is used with Obj2 in
						' Obj1View, and 1592 with Obj1 otherwise.
						If Obj1View Then
							lv2.SubItems.Add(langStr(1593, objCompareIn.objResults.objECAD.layers(k).name, Obj2))
						Else
							lv2.SubItems.Add(langStr(1592, objCompareIn.objResults.objECAD.layers(k).name, Obj1))
						End If
						lv2.Tag = "LY," & k & ",0"
						lv2.ToolTipText = lv2.Text & ": " & sMsg
						lvResults.Items.Add(lv2)
						bResults = True
					Case CW_CH_HEIGHT
						Dim lv3 As New ListViewItem
						lv3.Text = cwLanguage.clsLanguage.langStr(1501)
						Select Case objCompareIn.objResults.objECAD.layers(k).type
							Case PRIMARY
								lv3.SubItems.Add(langStr(1589, objCompareIn.objResults.objECAD.layers(k).name))
								lv3.ImageIndex = 34
							Case PLANE
								lv3.SubItems.Add(langStr(1590, objCompareIn.objResults.objECAD.layers(k).name))
								lv3.ImageIndex = 33
							Case Else
								lv3.SubItems.Add(langStr(1591, objCompareIn.objResults.objECAD.layers(k).name))
								lv3.ImageIndex = 35
						End Select
						' Only height changes report a value. The layer height is scaled and
						' rounded the same way as the board thickness below.
						lv3.SubItems.Add(langStr(1420, Math.Round(objCompareIn.objResults.objECAD.layers(k).Height / UnitScale, 4)) & sUnits)
						lv3.Tag = "LY," & k & ",0"
						lv3.ToolTipText = lv3.Text & ": " & sMsg
						lvResults.Items.Add(lv3)
						bResults = True
				End Select
			Next k
			
			
			
			'results in display units, Board results are in record index 0
			
			'NOTE: Height is offset relative to size of smallest distinct component on board
			' Design Type  part  instance
			' 1=Shape      part 0 instance 0..number of instances, 0
			' 2=Pad        part 0 instance 0..number of instances, 0
			' 3=Via        part  0 instance 0..number of instances, 0
			' 4=hole       part 0 instance 0..number of instances, 0
			' 5=Connection part 0 instance 0..number of instances, connection]
			' 6=Comp group part 0 instance 0..number of instances, 0
			' 7=Board      part  0 instance 0, 0
			
			
			'Board results are in record index 0, only one board allowed per file
			' handle mechanical results first
			If objCompareIn.objResults.objECAD.nBoards > 0 Then
				' Board results always come from Boards(0) and its Instances(0). The nBoards and
				' nInstances checks guard those index-zero reads.
				If objCompareIn.objResults.objECAD.Boards(0).nInstances > 0 Then
					'check for board reshape
					If (objCompareIn.objResults.objECAD.Boards(0).Instances(0).Changed And CW_CH_SHAPE) = CW_CH_SHAPE Then
						' Changed is tested bit by bit with And. A board whose Changed holds both
						' CW_CH_SHAPE and CW_CH_HEIGHT therefore gets two rows, a shape row and a
						' thickness row.
						Dim lvShape As New ListViewItem
						lvShape.Text = cwLanguage.clsLanguage.langStr(508)
						lvShape.SubItems.Add(cwLanguage.clsLanguage.langStr(1222))
						lvShape.ImageIndex = 24
						lvShape.Tag = "BD,0,0"
						lvShape.ToolTipText = lvShape.Text & ": " & sMsg
						lvResults.Items.Add(lvShape)
						bResults = True
					End If
					'Check for board thickness change
					If (objCompareIn.objResults.objECAD.Boards(0).Instances(0).Changed And CW_CH_HEIGHT) = CW_CH_HEIGHT Then
						Dim Hollow As New ListViewItem
						Hollow.Text = cwLanguage.clsLanguage.langStr(508)
						Hollow.SubItems.Add(cwLanguage.clsLanguage.langStr(1418))
						' The thickness value is read from Boards(0).Height, not from the
						' instance.
						Hollow.SubItems.Add(langStr(1420, Math.Round(objCompareIn.objResults.objECAD.Boards(0).Height / UnitScale, 4)) & sUnits)
						Hollow.ImageIndex = 24
						Hollow.Tag = "BD,0,0"
						Hollow.ToolTipText = Hollow.Text & ": " & sMsg
						lvResults.Items.Add(Hollow)
						bResults = True
					End If
				End If
				
				' Holes are summarized as counts rather than one row per hole. Each of added,
				' deleted and moved gets one row only when its count is above zero.
				If objCompareIn.objResults.objECAD.Boards(0).nNonPlatedHoles > 0 Then
					' The counters are reset before each hole collection because the plated hole
					' pass below reuses them.
					Added = 0 : Deleted = 0 : Changed = 0
					' count is the same variable as the Count local declared above, because Visual
					' Basic names are case-insensitive. It is reused by every loop after this one.
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nNonPlatedHoles - 1
						Select Case objCompareIn.objResults.objECAD.Boards(0).NonPlatedHoles(count).Changed
							Case CW_CH_ADDED
								Added = Added + 1
							Case CW_CH_DELETED
								Deleted = Deleted + 1
							Case CW_CH_MOVED
								Changed = Changed + 1
						End Select
					Next count
					If Added > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1220))
						' Added and deleted counts swap strings 1223 and 1224 depending on
						' Obj1View. For example, 3 added and 1 deleted in Obj1View produce one row
						' with 1223 and 3, and another with 1224 and 1, both naming Obj1.
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1223, CStr(Added), Obj1))
						Else
							lv.SubItems.Add(langStr(1224, CStr(Added), Obj2))
						End If
						lv.ImageIndex = 6
						lv.Tag = "NH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
					If Deleted > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1220))
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1224, CStr(Deleted), Obj1))
						Else
							lv.SubItems.Add(langStr(1223, CStr(Deleted), Obj2))
						End If
						lv.ImageIndex = 6
						lv.Tag = "NH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
					' Moved holes use the same string, 1276, in both views. Only the object name
					' changes.
					If Changed > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1220))
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1276, CStr(Changed), Obj1))
						Else
							lv.SubItems.Add(langStr(1276, CStr(Changed), Obj2))
						End If
						lv.ImageIndex = 6
						lv.Tag = "NH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
				End If
				
				' The plated hole pass follows the same pattern as the non-plated pass, with
				' strings 1225, 1226 and 1277, icon 18 and prefix "PH".
				If objCompareIn.objResults.objECAD.Boards(0).nPlatedHoles > 0 Then
					Added = 0 : Deleted = 0 : Changed = 0
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nPlatedHoles - 1
						Select Case objCompareIn.objResults.objECAD.Boards(0).PlatedHoles(count).Changed
							Case CW_CH_ADDED
								Added = Added + 1
							Case CW_CH_DELETED
								Deleted = Deleted + 1
							Case CW_CH_MOVED 'really only modified
								Changed = Changed + 1
						End Select
					Next count
					If Added > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1221))
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1225, CStr(Added), Obj1))
						Else
							lv.SubItems.Add(langStr(1226, CStr(Added), Obj2))
						End If
						lv.ImageIndex = 18
						lv.Tag = "PH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
					If Deleted > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1221))
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1226, CStr(Deleted), Obj1))
						Else
							lv.SubItems.Add(langStr(1225, CStr(Deleted), Obj2))
						End If
						lv.ImageIndex = 18
						lv.Tag = "PH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
					If Changed > 0 Then
						Dim lv As New ListViewItem
						lv.Text = cwLanguage.clsLanguage.langStr(508)
						lv.SubItems.Add(cwLanguage.clsLanguage.langStr(1221))
						If Obj1View = True Then
							lv.SubItems.Add(langStr(1277, CStr(Changed), Obj1))
						Else
							lv.SubItems.Add(langStr(1277, CStr(Changed), Obj2))
						End If
						lv.ImageIndex = 18
						lv.Tag = "PH,0,0"
						lv.ToolTipText = lv.Text & ": " & sMsg
						lvResults.Items.Add(lv)
						bResults = True
					End If
				End If
			End If
			
			' Each outline collection on the board is handed item by item to
			' DisplayKeepoutResults. The call receives the unit scale, the unit text and the
			' item's index within its own collection, and that index restarts at 0 for each
			' collection.
			If objCompareIn.objResults.objECAD.nBoards > 0 Then
				If objCompareIn.objResults.objECAD.Boards(0).nRouteKeepIns > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nRouteKeepIns - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).RouteKeepIns(count), UnitScale, sUnits, count)
					Next count
					' bResults is set whenever a collection is non-empty, whatever
					' DisplayKeepoutResults does with its items.
					bResults = True
				End If
				
				If objCompareIn.objResults.objECAD.Boards(0).nCompKeepIns > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nCompKeepIns - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).CompKeepIns(count), UnitScale, sUnits, count)
					Next count
					bResults = True
				End If
				
				If objCompareIn.objResults.objECAD.Boards(0).nRouteKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nRouteKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).RouteKeepOuts(count), UnitScale, sUnits, count)
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nCompKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nCompKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).CompKeepOuts(count), UnitScale, sUnits, count)
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nViaKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nViaKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).ViaKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nTraceKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nTraceKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).TraceKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nTestPKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nTestPKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).TestPKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nSilkKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nSilkKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).SilkKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nHoleKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nHoleKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).HoleKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nSoldermaskKeepOuts > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nSoldermaskKeepOuts - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).SoldermaskKeepOuts(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				' Component groups go through the same DisplayKeepoutResults path as the keep-ins
				' and keep-outs.
				If objCompareIn.objResults.objECAD.Boards(0).nCompGroups > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nCompGroups - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).CompGroups(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
				If objCompareIn.objResults.objECAD.Boards(0).nOtherOutlines > 0 Then
					For count = 0 To objCompareIn.objResults.objECAD.Boards(0).nOtherOutlines - 1
						Call DisplayKeepoutResults(objCompareIn.objResults.objECAD.Boards(0).OtherOutlines(count), UnitScale, sUnits, count)
						
					Next count
					bResults = True
				End If
			End If
			
			If objCompareIn.objResults.objECAD.nBoards > 0 Then
				If objCompareIn.objResults.objECAD.Boards(0).nComponents > 0 Then
					
					For k = 0 To objCompareIn.objResults.objECAD.Boards(0).nComponents - 1
						' One row per component instance. k is the component index and instanceIndex the
						' instance index, and both go into the Tag. An instance whose Changed
						' matches no case still gets a row, with its RefDes and an empty second
						' column.
						For instanceIndex = 0 To objCompareIn.objResults.objECAD.Boards(0).Components(k).nInstances - 1
							' A new item is made per instance, and sMsg is cleared so that text
							' from the previous instance does not carry into this row's third
							' column or tooltip.
							Dim lv As New ListViewItem
							sMsg = ""
							
							lv.Text = objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes
							
							Select Case objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).Changed
								
								Case CW_CH_MOVED
									lv.SubItems.Add(langStr(1058, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj2))
									' Under Option Strict Off each offset is used as a condition,
									' so only nonzero X, Y and Z deltas, and a nonzero rotation,
									' are appended to the message. In Obj1View the sign is
									' flipped. For example, Xpos 0.0127 with UnitScale 0.0254 is
									' shown as -0.5.
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Xpos Then
										If Obj1View Then
											sMsg = langStr(185, -Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Xpos / UnitScale, 4)) & sUnits
										Else
											sMsg = langStr(185, Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Xpos / UnitScale, 4)) & sUnits
										End If
									End If
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Ypos Then
										If Obj1View Then
											sMsg = sMsg & langStr(186, -Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Ypos / UnitScale, 4)) & sUnits
										Else
											sMsg = sMsg & langStr(186, Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Ypos / UnitScale, 4)) & sUnits
										End If
									End If
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Zpos Then
										If Obj1View Then
											sMsg = sMsg & langStr(187, -Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Zpos / UnitScale, 4)) & sUnits
										Else
											sMsg = sMsg & langStr(187, Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Zpos / UnitScale, 4)) & sUnits
										End If
									End If
									' Rotation is rounded to 4 decimals but is not unit-scaled. A
									' positive rounded value picks string 188. A value that is
									' zero or negative after rounding, such as 0.00001 rounding to
									' 0, picks 189.
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Rotation Then
										If Obj1View Then
											Rotation = -Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Rotation, 4)
										Else
											Rotation = Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.Rotation, 4)
										End If
										If Rotation > 0 Then
											sMsg = sMsg & langStr(188, CDbl(Rotation))
										Else
											sMsg = sMsg & langStr(189, CDbl(Rotation))
										End If
									End If
									' OnTop is only appended as a message. It does not affect the
									' icon or the Tag.
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.OnTop Then
										sMsg = sMsg & langStr(190)
									End If
									lv.ImageIndex = 23
								' Deleted and added instances swap both the string (1059 or 1060)
								' and the icon (11 or 3) depending on Obj1View, and sMsg stays
								' empty for them.
								Case CW_CH_DELETED
									If Obj1View Then
										lv.SubItems.Add(langStr(1059, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj2))
										lv.ImageIndex = 11
										sMsg = ""
									Else
										lv.SubItems.Add(langStr(1060, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj1))
										lv.ImageIndex = 3
										sMsg = ""
									End If
								Case CW_CH_ADDED
									If Obj1View Then
										lv.SubItems.Add(langStr(1060, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj2))
										lv.ImageIndex = 3
										sMsg = ""
									Else
										lv.SubItems.Add(langStr(1059, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj1))
										lv.ImageIndex = 11
										sMsg = ""
									End If
								' A height change uses the same icon as a move. Its value is
								' appended only when instanceHeight is nonzero, with the sign
								' flipped in Obj1View.
								Case CW_CH_HEIGHT
									lv.SubItems.Add(langStr(2161, objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).RefDes, Obj2))
									lv.ImageIndex = 23
									If objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.instanceHeight Then
										If Obj1View Then
											sMsg = langStr(2162, -Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.instanceHeight / UnitScale, 4)) & sUnits
										Else
											sMsg = langStr(2162, Math.Round(objCompareIn.objResults.objECAD.Boards(0).Components(k).Instances(instanceIndex).dLocation.instanceHeight / UnitScale, 4)) & sUnits
										End If
									End If
							End Select
							' The third column is always added, empty when no offset applied, so
							' every component row has the same number of subitems.
							lv.SubItems.Add(sMsg)
							' The Tag holds the component index and the instance index. For
							' example, component 3, instance 1 gives "CO,3,1".
							lv.Tag = "CO," & k & "," & instanceIndex
							lv.ToolTipText = lv.Text & ": " & sMsg
							lvResults.Items.Add(lv)
						Next instanceIndex
					Next k
					' Any component list that is not empty marks results as found, even if no
					' instance rows were added.
					bResults = True
				End If
			End If
			' With nothing found, one placeholder row is added with empty text, string 183 in the
			' second column, icon 0 and a Tag of "XX,0,0".
			If bResults = False Then
				Dim lv As New ListViewItem
				lv.SubItems.Add(" (" & cwLanguage.clsLanguage.langStr(183) & ")")
				lv.ImageIndex = 0
				lv.Tag = "XX,0,0"
				lvResults.Items.Add(lv)
			End If
			
			' The flag is set before SortColumns is called on column 0, so the sort runs with it
			' already true.
			SortAscending = True
			SortColumns(0)
			System.Windows.Forms.Cursor.Current = Cursors.Default
		End Sub
	End Class
