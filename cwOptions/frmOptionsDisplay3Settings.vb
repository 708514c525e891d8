' Keeps part display settings in step with six check boxes. Each CheckedChanged handler copies its
' box's Checked value into one flag under cwOP.cwSW(gdefaultCommand).eDisplay.sPart, so the entry
' that gdefaultCommand selects is the state they share. The handlers also fire when code changes
' Checked, so filling the boxes from stored values writes those values back.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Windows.Forms
Imports swdocumentmgr

Imports swconst
Imports swvballoontooltip

Imports cw2Functions.cwLanguage

Public Class frmOptionsDisplay3Settings

    Private Sub frmOptionsDisplay3Settings_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub chnAdditionEdgeAtNodes_CheckedChanged(sender As Object, e As EventArgs) Handles chnAdditionEdgeAtNodes.CheckedChanged
        ' The value goes to whichever entry gdefaultCommand selects at the moment the box changes.
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sView.eEdgeAtNode = chnAdditionEdgeAtNodes.Checked
    End Sub

    Private Sub chnComponentFrame_CheckedChanged(sender As Object, e As EventArgs) Handles chnComponentFrame.CheckedChanged
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sView.eComponentDimension = chnComponentFrame.Checked
    End Sub

    Private Sub chnTiles_CheckedChanged(sender As Object, e As EventArgs) Handles chnTiles.CheckedChanged
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sView.eTiles = chnTiles.Checked
    End Sub

    Private Sub chnRealView1_CheckedChanged(sender As Object, e As EventArgs) Handles chnRealView1.CheckedChanged
        ' This box and chnRealView2 write to the sRealView group, and the other four handlers
        ' write to sView.
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sRealView.eRealView = chnRealView1.Checked
    End Sub

    Private Sub chnRealView2_CheckedChanged(sender As Object, e As EventArgs) Handles chnRealView2.CheckedChanged
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sRealView.eAmbientShadow = chnRealView2.Checked
    End Sub

    Private Sub chnTweak_CheckedChanged(sender As Object, e As EventArgs) Handles chnTweak.CheckedChanged
        cwOP.cwSW(gdefaultCommand).eDisplay.sPart.sView.eTweak = chnTweak.Checked
    End Sub

End Class
