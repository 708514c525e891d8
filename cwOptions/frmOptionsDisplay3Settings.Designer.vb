<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptionsDisplay3Settings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents chnRealView1 As System.Windows.Forms.CheckBox
    Friend WithEvents chnRealView2 As System.Windows.Forms.CheckBox
    Friend WithEvents chnComponentFrame As System.Windows.Forms.CheckBox
    Friend WithEvents chnTiles As System.Windows.Forms.CheckBox
    Friend WithEvents chnAdditionEdgeAtNodes As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chnTweak As System.Windows.Forms.CheckBox

End Class
