Namespace DungeonMaster
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MovableBlock As BlockToggler
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents btnAutomaticLevelLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarningButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnViewMap As System.Windows.Forms.ToolStripButton
End Class
End Namespace
