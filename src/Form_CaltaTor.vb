<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CaltaTor
    Inherits DevComponents.DotNetBar.Metro.MetroForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Friend WithEvents Offload_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ReestablisAdmin_Button As Button
    Friend WithEvents DropFolderToDesktop As ToolStripMenuItem
    Friend WithEvents RenameDirectoryToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents CutFolder_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PasteFolder_ToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' This constant is Private, so it is visible only inside Form_CaltaTor, across all of its
    ''' partial parts.
    ''' </summary>
    Private Const DUMMY As String = "DUMMY"
End Class
