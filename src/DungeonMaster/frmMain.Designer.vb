Namespace DungeonMaster
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnQ2L2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnQ2L9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnToggleExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents cdgOpenROM As System.Windows.Forms.OpenFileDialog
    Friend WithEvents picDoorRight As System.Windows.Forms.PictureBox
    Friend WithEvents picDoorLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picDoorTop As System.Windows.Forms.PictureBox
    Friend WithEvents picDoorBottom As System.Windows.Forms.PictureBox
    Friend WithEvents picRoom As System.Windows.Forms.PictureBox
    Friend WithEvents chkDark As ImgToggler
    Friend WithEvents chkBlock As ImgToggler
    Friend WithEvents tglSound As ImgToggler
    Friend WithEvents tglborderColorOld As ImgToggler
    Friend WithEvents tglBorderPalette As ImgToggler
    Friend WithEvents picEnemies As System.Windows.Forms.PictureBox
    Friend WithEvents cmnItem As System.Windows.Forms.ContextMenu
    Friend WithEvents cmnItemList As System.Windows.Forms.MenuItem
    Friend WithEvents cmnItemMap As System.Windows.Forms.MenuItem
    Friend WithEvents picItem As System.Windows.Forms.PictureBox
    Friend WithEvents tglItemPos As ImgToggler
    Friend WithEvents lblHex As System.Windows.Forms.Label
    Friend WithEvents imlMain As System.Windows.Forms.ImageList
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lblBoss As System.Windows.Forms.Label
    Friend WithEvents lblCompass As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents picSubMap As System.Windows.Forms.PictureBox
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents pnlSSOffset As System.Windows.Forms.Panel
    Friend WithEvents picSubmapOffset As System.Windows.Forms.PictureBox
    Friend WithEvents pnlOffset As System.Windows.Forms.Panel
    Friend WithEvents picLittleMap As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCombos As System.Windows.Forms.Panel
    Friend WithEvents picItemSpot As System.Windows.Forms.PictureBox
    Friend WithEvents FlagTips As System.Windows.Forms.ToolTip
    Friend WithEvents EnemyGroupToggler As ImgToggler
    Friend WithEvents BossGroupToggler As ImgToggler
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnEditScreenStairs As System.Windows.Forms.LinkLabel
    Friend WithEvents btnGoToDest As System.Windows.Forms.LinkLabel
    Friend WithEvents PassageItemDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents btnEditLayout As System.Windows.Forms.ToolStripButton

    Friend WithEvents picHiddenStair As System.Windows.Forms.PictureBox

    Friend WithEvents FileWatcher As System.IO.FileSystemWatcher
    Friend WithEvents FileChangedPanel As System.Windows.Forms.Panel
    Friend WithEvents IgnoreChangedFileButton As System.Windows.Forms.Button
    Friend WithEvents ReloadChangedFileButton As System.Windows.Forms.Button

End Class
End Namespace
