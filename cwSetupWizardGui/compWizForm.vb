' Declares the designer half of a Windows Forms wizard form: its private state fields, the
' controls the designer creates, and the Dispose override. Dispose releases the designer's
' component container before the base form tears itself down.
#Region "Option Statements"
Option Strict On
Option Explicit On
#End Region

#Region "Imports Statements"
Imports cwDatabase.clsDataBase
Imports cwUDTDEF
Imports cwLanguage.clsLanguage
Imports cwCustomControls.ctlCWUserInput

Imports EdmLib


#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class compWizForm
    Inherits System.Windows.Forms.Form

#Region "Private variables"

    Private DirectoriesToClean As String()

#End Region
  
    Private myComputer As DevComponents.DotNetBar.CrumbBarItem

    Private LastPath As String
    Private boldFont As Font
    Private unboldFont As Font

#Region "Added 2/8/10"
    Private mCompWizardSettings As CompWizardSettings
    Private mComponentsProcessed As Hashtable
#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form's Dispose run even when disposing the components throws.
        Try
            ' Managed components are released only on an explicit dispose (disposing True). The
            ' components container can be Nothing when the designer added no components that need
            ' it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel3 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cbFolder As cwCustomControls.ctlCWCrumbBar

End Class
