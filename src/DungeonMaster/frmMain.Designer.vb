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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.btnOpen = New System.Windows.Forms.ToolStripButton
        Me.btnSave = New System.Windows.Forms.ToolStripButton
        Me.btnSaveAndPlay = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.btnClear = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.btnQ1L1 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L2 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L3 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L4 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L5 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L6 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L7 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L8 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ1L9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripDropDownButton2 = New System.Windows.Forms.ToolStripDropDownButton
        Me.btnQ2L1 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L2 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L3 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L4 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L5 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L6 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L7 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L8 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnQ2L9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.btnAutomaticLevelLoad = New System.Windows.Forms.ToolStripMenuItem
        Me.btnShowItemPositions = New System.Windows.Forms.ToolStripMenuItem
        Me.btnEditLayout = New System.Windows.Forms.ToolStripButton
        Me.btnViewMap = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.BtnToggleExpand = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnHelp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.WarningButton = New System.Windows.Forms.ToolStripButton
        Me.cdgOpenROM = New System.Windows.Forms.OpenFileDialog
        Me.CompositeMap = New DungeonMaster.CompositeMap
        Me.lblHex = New System.Windows.Forms.Label
        Me.lblLevel = New System.Windows.Forms.Label
        Me.picTinyMap = New System.Windows.Forms.PictureBox
        Me.btnEditScreenStairs = New System.Windows.Forms.LinkLabel
        Me.btnGoToDest = New System.Windows.Forms.LinkLabel
        Me.PassageItemDisplay = New System.Windows.Forms.PictureBox
        Me.picEnemies = New System.Windows.Forms.PictureBox
        Me.picDoorTop = New System.Windows.Forms.PictureBox
        Me.picDoorBottom = New System.Windows.Forms.PictureBox
        Me.picDoorLeft = New System.Windows.Forms.PictureBox
        Me.picDoorRight = New System.Windows.Forms.PictureBox
        Me.pnlCombos = New System.Windows.Forms.Panel
        Me.picItemSpot = New System.Windows.Forms.PictureBox
        Me.MovableBlock = New DungeonMaster.BlockToggler
        Me.ItemPos1 = New System.Windows.Forms.PictureBox
        Me.ItemPos2 = New System.Windows.Forms.PictureBox
        Me.ItemPos3 = New System.Windows.Forms.PictureBox
        Me.ItemPos4 = New System.Windows.Forms.PictureBox
        Me.picRoom = New System.Windows.Forms.PictureBox
        Me.ScreenBorder = New System.Windows.Forms.PictureBox
        Me.chkDark = New DungeonMaster.ImgToggler
        Me.chkBlock = New DungeonMaster.ImgToggler
        Me.tglSound = New DungeonMaster.ImgToggler
        Me.tglBorderPalette = New DungeonMaster.ImgToggler
        Me.tglborderColorOld = New DungeonMaster.ImgToggler
        Me.tglItemPos = New DungeonMaster.ImgToggler
        Me.Label4 = New System.Windows.Forms.Label
        Me.picItem = New System.Windows.Forms.PictureBox
        Me.btnPlaceItem = New System.Windows.Forms.LinkLabel
        Me.OptionToggler = New DungeonMaster.ImgToggler
        Me.OptionsLabel = New System.Windows.Forms.Label
        Me.picHiddenStair = New System.Windows.Forms.PictureBox
        Me.itemsBox = New System.Windows.Forms.PictureBox
        Me.ExtrasPanel = New System.Windows.Forms.Panel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.lblBoss = New System.Windows.Forms.Label
        Me.lblCompass = New System.Windows.Forms.Label
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.pnlOffset = New System.Windows.Forms.Panel
        Me.picLittleMap = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.picSubMap = New System.Windows.Forms.PictureBox
        Me.pnlSSOffset = New System.Windows.Forms.Panel
        Me.picSubmapOffset = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.EnemyGroupToggler = New DungeonMaster.ImgToggler
        Me.BossGroupToggler = New DungeonMaster.ImgToggler
        Me.ItemPos1Dragger = New DungeonMaster.BetterDragger
        Me.ItemPos2Dragger = New DungeonMaster.BetterDragger
        Me.ItemPos3Dragger = New DungeonMaster.BetterDragger
        Me.ItemPos4Dragger = New DungeonMaster.BetterDragger
        Me.cmnItem = New System.Windows.Forms.ContextMenu
        Me.cmnItemList = New System.Windows.Forms.MenuItem
        Me.cmnItemMap = New System.Windows.Forms.MenuItem
        Me.imlMain = New System.Windows.Forms.ImageList(Me.components)
        Me.FlagTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.FileWatcher = New System.IO.FileSystemWatcher
        Me.FileChangedPanel = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.ReloadChangedFileButton = New System.Windows.Forms.Button
        Me.IgnoreChangedFileButton = New System.Windows.Forms.Button
        Me.SplashLogo = New System.Windows.Forms.PictureBox
        Me.ToolStrip1.SuspendLayout()
        CType(Me.picTinyMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PassageItemDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picEnemies, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDoorTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDoorBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDoorLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDoorRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCombos.SuspendLayout()
        CType(Me.picItemSpot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MovableBlock, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemPos1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemPos2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemPos3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ItemPos4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScreenBorder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHiddenStair, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.itemsBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ExtrasPanel.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOffset.SuspendLayout()
        CType(Me.picLittleMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSubMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSSOffset.SuspendLayout()
        CType(Me.picSubmapOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FileWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FileChangedPanel.SuspendLayout()
        CType(Me.SplashLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOpen, Me.btnSave, Me.btnSaveAndPlay, Me.toolStripSeparator, Me.btnClear, Me.ToolStripSeparator1, Me.ToolStripDropDownButton1, Me.ToolStripDropDownButton2, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.btnEditLayout, Me.btnViewMap, Me.ToolStripSeparator3, Me.BtnToggleExpand, Me.ToolStripSeparator4, Me.btnHelp, Me.ToolStripButton2, Me.WarningButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(976, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnOpen
        '
        Me.btnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Text = "Open"
        Me.btnOpen.ToolTipText = "Open a cartridge image (Ctrl+O)"
        '
        'btnSave
        '
        Me.btnSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSave.Enabled = False
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Text = "Save"
        Me.btnSave.ToolTipText = "Save the image (Ctrl+S)"
        '
        'btnSaveAndPlay
        '
        Me.btnSaveAndPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnSaveAndPlay.Enabled = False
        Me.btnSaveAndPlay.Name = "btnSaveAndPlay"
        Me.btnSaveAndPlay.Text = "Play"
        Me.btnSaveAndPlay.ToolTipText = "Save, then open the image in the emulator"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        '
        'btnClear
        '
        Me.btnClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnClear.Enabled = False
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Text = "Clear"
        Me.btnClear.ToolTipText = "Clear the selected screen (Delete)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQ1L1, Me.btnQ1L2, Me.btnQ1L3, Me.btnQ1L4, Me.btnQ1L5, Me.btnQ1L6, Me.btnQ1L7, Me.btnQ1L8, Me.btnQ1L9})
        Me.ToolStripDropDownButton1.Enabled = False
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Text = "Quest 1"
        '
        'btnQ1L1
        '
        Me.btnQ1L1.Name = "btnQ1L1"
        Me.btnQ1L1.Tag = "0"
        Me.btnQ1L1.Text = "Level 1"
        '
        'btnQ1L2
        '
        Me.btnQ1L2.Name = "btnQ1L2"
        Me.btnQ1L2.Tag = "1"
        Me.btnQ1L2.Text = "Level 2"
        '
        'btnQ1L3
        '
        Me.btnQ1L3.Name = "btnQ1L3"
        Me.btnQ1L3.Tag = "2"
        Me.btnQ1L3.Text = "Level 3"
        '
        'btnQ1L4
        '
        Me.btnQ1L4.Name = "btnQ1L4"
        Me.btnQ1L4.Tag = "3"
        Me.btnQ1L4.Text = "Level 4"
        '
        'btnQ1L5
        '
        Me.btnQ1L5.Name = "btnQ1L5"
        Me.btnQ1L5.Tag = "4"
        Me.btnQ1L5.Text = "Level 5"
        '
        'btnQ1L6
        '
        Me.btnQ1L6.Name = "btnQ1L6"
        Me.btnQ1L6.Tag = "5"
        Me.btnQ1L6.Text = "Level 6"
        '
        'btnQ1L7
        '
        Me.btnQ1L7.Name = "btnQ1L7"
        Me.btnQ1L7.Tag = "6"
        Me.btnQ1L7.Text = "Level 7"
        '
        'btnQ1L8
        '
        Me.btnQ1L8.Name = "btnQ1L8"
        Me.btnQ1L8.Tag = "7"
        Me.btnQ1L8.Text = "Level 8"
        '
        'btnQ1L9
        '
        Me.btnQ1L9.Name = "btnQ1L9"
        Me.btnQ1L9.Tag = "8"
        Me.btnQ1L9.Text = "Level 9"
        '
        'ToolStripDropDownButton2
        '
        Me.ToolStripDropDownButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnQ2L1, Me.btnQ2L2, Me.btnQ2L3, Me.btnQ2L4, Me.btnQ2L5, Me.btnQ2L6, Me.btnQ2L7, Me.btnQ2L8, Me.btnQ2L9})
        Me.ToolStripDropDownButton2.Enabled = False
        Me.ToolStripDropDownButton2.Name = "ToolStripDropDownButton2"
        Me.ToolStripDropDownButton2.Text = "Quest 2"
        '
        'btnQ2L1
        '
        Me.btnQ2L1.Name = "btnQ2L1"
        Me.btnQ2L1.Tag = "0"
        Me.btnQ2L1.Text = "Level 1"
        '
        'btnQ2L2
        '
        Me.btnQ2L2.Name = "btnQ2L2"
        Me.btnQ2L2.Tag = "1"
        Me.btnQ2L2.Text = "Level 2"
        '
        'btnQ2L3
        '
        Me.btnQ2L3.Name = "btnQ2L3"
        Me.btnQ2L3.Tag = "2"
        Me.btnQ2L3.Text = "Level 3"
        '
        'btnQ2L4
        '
        Me.btnQ2L4.Name = "btnQ2L4"
        Me.btnQ2L4.Tag = "3"
        Me.btnQ2L4.Text = "Level 4"
        '
        'btnQ2L5
        '
        Me.btnQ2L5.Name = "btnQ2L5"
        Me.btnQ2L5.Tag = "4"
        Me.btnQ2L5.Text = "Level 5"
        '
        'btnQ2L6
        '
        Me.btnQ2L6.Name = "btnQ2L6"
        Me.btnQ2L6.Tag = "5"
        Me.btnQ2L6.Text = "Level 6"
        '
        'btnQ2L7
        '
        Me.btnQ2L7.Name = "btnQ2L7"
        Me.btnQ2L7.Tag = "6"
        Me.btnQ2L7.Text = "Level 7"
        '
        'btnQ2L8
        '
        Me.btnQ2L8.Name = "btnQ2L8"
        Me.btnQ2L8.Tag = "7"
        Me.btnQ2L8.Text = "Level 8"
        '
        'btnQ2L9
        '
        Me.btnQ2L9.Name = "btnQ2L9"
        Me.btnQ2L9.Tag = "8"
        Me.btnQ2L9.Text = "Level 9"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAutomaticLevelLoad, Me.btnShowItemPositions})
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Text = "Options"
        '
        'btnAutomaticLevelLoad
        '
        Me.btnAutomaticLevelLoad.CheckOnClick = True
        Me.btnAutomaticLevelLoad.Name = "btnAutomaticLevelLoad"
        Me.btnAutomaticLevelLoad.Text = "Automatic level load"
        '
        'btnShowItemPositions
        '
        Me.btnShowItemPositions.CheckOnClick = True
        Me.btnShowItemPositions.Name = "btnShowItemPositions"
        Me.btnShowItemPositions.Text = "Show item positions"
        '
        'btnEditLayout
        '
        Me.btnEditLayout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnEditLayout.Enabled = False
        Me.btnEditLayout.Name = "btnEditLayout"
        Me.btnEditLayout.Text = "Layout"
        Me.btnEditLayout.ToolTipText = "Edit the layout of this room"
        '
        'btnViewMap
        '
        Me.btnViewMap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnViewMap.Enabled = False
        Me.btnViewMap.Name = "btnViewMap"
        Me.btnViewMap.Text = "Map"
        Me.btnViewMap.ToolTipText = "View the map of this level"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'BtnToggleExpand
        '
        Me.BtnToggleExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnToggleExpand.Name = "BtnToggleExpand"
        Me.BtnToggleExpand.Text = "More"
        Me.BtnToggleExpand.ToolTipText = "Show or hide the level data"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'btnHelp
        '
        Me.btnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Text = "Help"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.Visible = False
        '
        'WarningButton
        '
        Me.WarningButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.WarningButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.WarningButton.ForeColor = System.Drawing.Color.DarkRed
        Me.WarningButton.Name = "WarningButton"
        Me.WarningButton.Text = "Warning"
        Me.WarningButton.Visible = False
        '
        'cdgOpenROM
        '
        Me.cdgOpenROM.Filter = "Cartridge images (*.nes)|*.nes|All files (*.*)|*.*"
        Me.cdgOpenROM.Title = "Open a cartridge image"
        '
        'CompositeMap
        '
        Me.CompositeMap.BackColor = System.Drawing.Color.Black
        Me.CompositeMap.Location = New System.Drawing.Point(8, 36)
        Me.CompositeMap.Name = "CompositeMap"
        Me.CompositeMap.Size = New System.Drawing.Size(128, 64)
        Me.CompositeMap.TabIndex = 1
        '
        'lblHex
        '
        Me.lblHex.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHex.Location = New System.Drawing.Point(8, 106)
        Me.lblHex.Name = "lblHex"
        Me.lblHex.Size = New System.Drawing.Size(128, 16)
        Me.lblHex.TabIndex = 2
        '
        'lblLevel
        '
        Me.lblLevel.AutoSize = True
        Me.lblLevel.Location = New System.Drawing.Point(8, 124)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(42, 13)
        Me.lblLevel.TabIndex = 3
        Me.lblLevel.Text = "Level 1"
        '
        'picTinyMap
        '
        Me.picTinyMap.BackColor = System.Drawing.Color.Black
        Me.picTinyMap.Location = New System.Drawing.Point(8, 142)
        Me.picTinyMap.Name = "picTinyMap"
        Me.picTinyMap.Size = New System.Drawing.Size(64, 32)
        Me.picTinyMap.TabIndex = 4
        Me.picTinyMap.TabStop = False
        '
        'btnEditScreenStairs
        '
        Me.btnEditScreenStairs.AutoSize = True
        Me.btnEditScreenStairs.Location = New System.Drawing.Point(8, 182)
        Me.btnEditScreenStairs.Name = "btnEditScreenStairs"
        Me.btnEditScreenStairs.Size = New System.Drawing.Size(58, 13)
        Me.btnEditScreenStairs.TabIndex = 5
        Me.btnEditScreenStairs.TabStop = True
        Me.btnEditScreenStairs.Text = "Edit stairs"
        Me.btnEditScreenStairs.Visible = False
        '
        'btnGoToDest
        '
        Me.btnGoToDest.AutoSize = True
        Me.btnGoToDest.Location = New System.Drawing.Point(8, 198)
        Me.btnGoToDest.Name = "btnGoToDest"
        Me.btnGoToDest.Size = New System.Drawing.Size(93, 13)
        Me.btnGoToDest.TabIndex = 6
        Me.btnGoToDest.TabStop = True
        Me.btnGoToDest.Text = "Go to destination"
        Me.btnGoToDest.Visible = False
        '
        'PassageItemDisplay
        '
        Me.PassageItemDisplay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PassageItemDisplay.Location = New System.Drawing.Point(104, 180)
        Me.PassageItemDisplay.Name = "PassageItemDisplay"
        Me.PassageItemDisplay.Size = New System.Drawing.Size(16, 16)
        Me.PassageItemDisplay.TabIndex = 7
        Me.PassageItemDisplay.TabStop = False
        Me.PassageItemDisplay.Visible = False
        '
        'picEnemies
        '
        Me.picEnemies.BackColor = System.Drawing.Color.Black
        Me.picEnemies.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picEnemies.Location = New System.Drawing.Point(408, 172)
        Me.picEnemies.Name = "picEnemies"
        Me.picEnemies.Size = New System.Drawing.Size(64, 32)
        Me.picEnemies.TabIndex = 8
        Me.picEnemies.TabStop = False
        '
        'picDoorTop
        '
        Me.picDoorTop.Location = New System.Drawing.Point(248, 36)
        Me.picDoorTop.Name = "picDoorTop"
        Me.picDoorTop.Size = New System.Drawing.Size(48, 32)
        Me.picDoorTop.TabIndex = 9
        Me.picDoorTop.TabStop = False
        '
        'picDoorBottom
        '
        Me.picDoorBottom.Location = New System.Drawing.Point(248, 180)
        Me.picDoorBottom.Name = "picDoorBottom"
        Me.picDoorBottom.Size = New System.Drawing.Size(48, 32)
        Me.picDoorBottom.TabIndex = 10
        Me.picDoorBottom.TabStop = False
        '
        'picDoorLeft
        '
        Me.picDoorLeft.Location = New System.Drawing.Point(144, 100)
        Me.picDoorLeft.Name = "picDoorLeft"
        Me.picDoorLeft.Size = New System.Drawing.Size(32, 48)
        Me.picDoorLeft.TabIndex = 11
        Me.picDoorLeft.TabStop = False
        '
        'picDoorRight
        '
        Me.picDoorRight.Location = New System.Drawing.Point(368, 100)
        Me.picDoorRight.Name = "picDoorRight"
        Me.picDoorRight.Size = New System.Drawing.Size(32, 48)
        Me.picDoorRight.TabIndex = 12
        Me.picDoorRight.TabStop = False
        '
        'pnlCombos
        '
        Me.pnlCombos.Controls.Add(Me.ItemPos1)
        Me.pnlCombos.Controls.Add(Me.ItemPos2)
        Me.pnlCombos.Controls.Add(Me.ItemPos3)
        Me.pnlCombos.Controls.Add(Me.ItemPos4)
        Me.pnlCombos.Controls.Add(Me.picItemSpot)
        Me.pnlCombos.Controls.Add(Me.MovableBlock)
        Me.pnlCombos.Location = New System.Drawing.Point(176, 68)
        Me.pnlCombos.Name = "pnlCombos"
        Me.pnlCombos.Size = New System.Drawing.Size(192, 112)
        Me.pnlCombos.TabIndex = 13
        '
        'picItemSpot
        '
        Me.picItemSpot.BackColor = System.Drawing.Color.Transparent
        Me.picItemSpot.Location = New System.Drawing.Point(80, 48)
        Me.picItemSpot.Name = "picItemSpot"
        Me.picItemSpot.Size = New System.Drawing.Size(16, 16)
        Me.picItemSpot.TabIndex = 0
        Me.picItemSpot.TabStop = False
        Me.picItemSpot.Visible = False
        '
        'MovableBlock
        '
        Me.MovableBlock.BackColor = System.Drawing.Color.Transparent
        Me.MovableBlock.Location = New System.Drawing.Point(40, 24)
        Me.MovableBlock.Name = "MovableBlock"
        Me.MovableBlock.Size = New System.Drawing.Size(32, 32)
        Me.MovableBlock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.MovableBlock.TabIndex = 1
        Me.MovableBlock.TabStop = False
        Me.MovableBlock.Visible = False
        '
        'ItemPos1
        '
        Me.ItemPos1.BackColor = System.Drawing.Color.Yellow
        Me.ItemPos1.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.ItemPos1.Location = New System.Drawing.Point(0, 0)
        Me.ItemPos1.Name = "ItemPos1"
        Me.ItemPos1.Size = New System.Drawing.Size(16, 16)
        Me.ItemPos1.TabIndex = 2
        Me.ItemPos1.TabStop = False
        Me.ItemPos1.Visible = False
        '
        'ItemPos2
        '
        Me.ItemPos2.BackColor = System.Drawing.Color.Orange
        Me.ItemPos2.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.ItemPos2.Location = New System.Drawing.Point(16, 0)
        Me.ItemPos2.Name = "ItemPos2"
        Me.ItemPos2.Size = New System.Drawing.Size(16, 16)
        Me.ItemPos2.TabIndex = 3
        Me.ItemPos2.TabStop = False
        Me.ItemPos2.Visible = False
        '
        'ItemPos3
        '
        Me.ItemPos3.BackColor = System.Drawing.Color.Magenta
        Me.ItemPos3.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.ItemPos3.Location = New System.Drawing.Point(32, 0)
        Me.ItemPos3.Name = "ItemPos3"
        Me.ItemPos3.Size = New System.Drawing.Size(16, 16)
        Me.ItemPos3.TabIndex = 4
        Me.ItemPos3.TabStop = False
        Me.ItemPos3.Visible = False
        '
        'ItemPos4
        '
        Me.ItemPos4.BackColor = System.Drawing.Color.Cyan
        Me.ItemPos4.Cursor = System.Windows.Forms.Cursors.SizeAll
        Me.ItemPos4.Location = New System.Drawing.Point(48, 0)
        Me.ItemPos4.Name = "ItemPos4"
        Me.ItemPos4.Size = New System.Drawing.Size(16, 16)
        Me.ItemPos4.TabIndex = 5
        Me.ItemPos4.TabStop = False
        Me.ItemPos4.Visible = False
        '
        'ItemPos1Dragger
        '
        Me.ItemPos1Dragger.Control = Me.ItemPos1
        Me.ItemPos1Dragger.GridSize = 16
        Me.ItemPos1Dragger.Range = New System.Drawing.Size(12, 7)
        '
        'ItemPos2Dragger
        '
        Me.ItemPos2Dragger.Control = Me.ItemPos2
        Me.ItemPos2Dragger.GridSize = 16
        Me.ItemPos2Dragger.Range = New System.Drawing.Size(12, 7)
        '
        'ItemPos3Dragger
        '
        Me.ItemPos3Dragger.Control = Me.ItemPos3
        Me.ItemPos3Dragger.GridSize = 16
        Me.ItemPos3Dragger.Range = New System.Drawing.Size(12, 7)
        '
        'ItemPos4Dragger
        '
        Me.ItemPos4Dragger.Control = Me.ItemPos4
        Me.ItemPos4Dragger.GridSize = 16
        Me.ItemPos4Dragger.Range = New System.Drawing.Size(12, 7)
        '
        'picRoom
        '
        Me.picRoom.BackColor = System.Drawing.Color.Black
        Me.picRoom.Location = New System.Drawing.Point(144, 36)
        Me.picRoom.Name = "picRoom"
        Me.picRoom.Size = New System.Drawing.Size(256, 176)
        Me.picRoom.TabIndex = 14
        Me.picRoom.TabStop = False
        '
        'ScreenBorder
        '
        Me.ScreenBorder.BackColor = System.Drawing.Color.DimGray
        Me.ScreenBorder.Location = New System.Drawing.Point(142, 34)
        Me.ScreenBorder.Name = "ScreenBorder"
        Me.ScreenBorder.Size = New System.Drawing.Size(260, 180)
        Me.ScreenBorder.TabIndex = 15
        Me.ScreenBorder.TabStop = False
        '
        'chkDark
        '
        Me.chkDark.Image = CType(resources.GetObject("chkDark.Image"), System.Drawing.Image)
        Me.chkDark.Location = New System.Drawing.Point(408, 36)
        Me.chkDark.Name = "chkDark"
        Me.chkDark.Size = New System.Drawing.Size(32, 32)
        Me.chkDark.StateCount = 2
        Me.chkDark.TabIndex = 16
        '
        'chkBlock
        '
        Me.chkBlock.Image = CType(resources.GetObject("chkBlock.Image"), System.Drawing.Image)
        Me.chkBlock.Location = New System.Drawing.Point(444, 36)
        Me.chkBlock.Name = "chkBlock"
        Me.chkBlock.Size = New System.Drawing.Size(32, 32)
        Me.chkBlock.StateCount = 2
        Me.chkBlock.TabIndex = 17
        '
        'tglSound
        '
        Me.tglSound.Image = CType(resources.GetObject("tglSound.Image"), System.Drawing.Image)
        Me.tglSound.Location = New System.Drawing.Point(480, 36)
        Me.tglSound.Name = "tglSound"
        Me.tglSound.Size = New System.Drawing.Size(32, 32)
        Me.tglSound.StateCount = 4
        Me.tglSound.TabIndex = 18
        '
        'tglBorderPalette
        '
        Me.tglBorderPalette.Image = CType(resources.GetObject("tglBorderPalette.Image"), System.Drawing.Image)
        Me.tglBorderPalette.Location = New System.Drawing.Point(516, 36)
        Me.tglBorderPalette.Name = "tglBorderPalette"
        Me.tglBorderPalette.Size = New System.Drawing.Size(32, 32)
        Me.tglBorderPalette.StateCount = 4
        Me.tglBorderPalette.TabIndex = 19
        '
        'tglborderColorOld
        '
        Me.tglborderColorOld.Image = CType(resources.GetObject("tglborderColorOld.Image"), System.Drawing.Image)
        Me.tglborderColorOld.Location = New System.Drawing.Point(516, 36)
        Me.tglborderColorOld.Name = "tglborderColorOld"
        Me.tglborderColorOld.Size = New System.Drawing.Size(32, 32)
        Me.tglborderColorOld.StateCount = 4
        Me.tglborderColorOld.TabIndex = 20
        Me.tglborderColorOld.Visible = False
        '
        'tglItemPos
        '
        Me.tglItemPos.Image = CType(resources.GetObject("tglItemPos.Image"), System.Drawing.Image)
        Me.tglItemPos.Location = New System.Drawing.Point(408, 72)
        Me.tglItemPos.Name = "tglItemPos"
        Me.tglItemPos.Size = New System.Drawing.Size(32, 32)
        Me.tglItemPos.StateCount = 4
        Me.tglItemPos.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(448, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Item"
        '
        'picItem
        '
        Me.picItem.BackColor = System.Drawing.Color.Black
        Me.picItem.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picItem.Image = New System.Drawing.Bitmap(24, 22)
        Me.picItem.Location = New System.Drawing.Point(484, 77)
        Me.picItem.Name = "picItem"
        Me.picItem.Size = New System.Drawing.Size(24, 22)
        Me.picItem.TabIndex = 23
        Me.picItem.TabStop = False
        '
        'btnPlaceItem
        '
        Me.btnPlaceItem.AutoSize = True
        Me.btnPlaceItem.Location = New System.Drawing.Point(516, 82)
        Me.btnPlaceItem.Name = "btnPlaceItem"
        Me.btnPlaceItem.Size = New System.Drawing.Size(56, 13)
        Me.btnPlaceItem.TabIndex = 24
        Me.btnPlaceItem.TabStop = True
        Me.btnPlaceItem.Text = "Place item"
        Me.btnPlaceItem.Visible = False
        '
        'OptionToggler
        '
        Me.OptionToggler.Image = CType(resources.GetObject("OptionToggler.Image"), System.Drawing.Image)
        Me.OptionToggler.Location = New System.Drawing.Point(408, 108)
        Me.OptionToggler.Name = "OptionToggler"
        Me.OptionToggler.Size = New System.Drawing.Size(32, 32)
        Me.OptionToggler.StateCount = 8
        Me.OptionToggler.TabIndex = 25
        '
        'OptionsLabel
        '
        Me.OptionsLabel.Location = New System.Drawing.Point(408, 146)
        Me.OptionsLabel.Name = "OptionsLabel"
        Me.OptionsLabel.Size = New System.Drawing.Size(224, 16)
        Me.OptionsLabel.TabIndex = 26
        '
        'picHiddenStair
        '
        Me.picHiddenStair.Location = New System.Drawing.Point(448, 116)
        Me.picHiddenStair.Name = "picHiddenStair"
        Me.picHiddenStair.Size = New System.Drawing.Size(16, 16)
        Me.picHiddenStair.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picHiddenStair.TabIndex = 27
        Me.picHiddenStair.TabStop = False
        Me.picHiddenStair.Visible = False
        '
        'itemsBox
        '
        Me.itemsBox.Image = CType(resources.GetObject("itemsBox.Image"), System.Drawing.Image)
        Me.itemsBox.Location = New System.Drawing.Point(0, 204)
        Me.itemsBox.Name = "itemsBox"
        Me.itemsBox.Size = New System.Drawing.Size(512, 16)
        Me.itemsBox.TabIndex = 28
        Me.itemsBox.TabStop = False
        Me.itemsBox.Visible = False
        '
        'ExtrasPanel
        '
        Me.ExtrasPanel.Controls.Add(Me.PictureBox3)
        Me.ExtrasPanel.Controls.Add(Me.Label2)
        Me.ExtrasPanel.Controls.Add(Me.lblStart)
        Me.ExtrasPanel.Controls.Add(Me.lblBoss)
        Me.ExtrasPanel.Controls.Add(Me.lblCompass)
        Me.ExtrasPanel.Controls.Add(Me.picMap)
        Me.ExtrasPanel.Controls.Add(Me.pnlOffset)
        Me.ExtrasPanel.Controls.Add(Me.PictureBox1)
        Me.ExtrasPanel.Controls.Add(Me.Label3)
        Me.ExtrasPanel.Controls.Add(Me.picSubMap)
        Me.ExtrasPanel.Controls.Add(Me.pnlSSOffset)
        Me.ExtrasPanel.Controls.Add(Me.PictureBox2)
        Me.ExtrasPanel.Controls.Add(Me.Label8)
        Me.ExtrasPanel.Controls.Add(Me.EnemyGroupToggler)
        Me.ExtrasPanel.Controls.Add(Me.BossGroupToggler)
        Me.ExtrasPanel.Location = New System.Drawing.Point(680, 28)
        Me.ExtrasPanel.Name = "ExtrasPanel"
        Me.ExtrasPanel.Size = New System.Drawing.Size(296, 192)
        Me.ExtrasPanel.TabIndex = 29
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PictureBox3.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(1, 192)
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Level map"
        '
        'lblStart
        '
        Me.lblStart.BackColor = System.Drawing.Color.LimeGreen
        Me.lblStart.Location = New System.Drawing.Point(12, 25)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(8, 6)
        Me.lblStart.TabIndex = 2
        '
        'lblBoss
        '
        Me.lblBoss.BackColor = System.Drawing.Color.Red
        Me.lblBoss.Location = New System.Drawing.Point(28, 25)
        Me.lblBoss.Name = "lblBoss"
        Me.lblBoss.Size = New System.Drawing.Size(8, 6)
        Me.lblBoss.TabIndex = 3
        '
        'lblCompass
        '
        Me.lblCompass.BackColor = System.Drawing.Color.DodgerBlue
        Me.lblCompass.Location = New System.Drawing.Point(44, 25)
        Me.lblCompass.Name = "lblCompass"
        Me.lblCompass.Size = New System.Drawing.Size(8, 6)
        Me.lblCompass.TabIndex = 4
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.Color.Black
        Me.picMap.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picMap.Location = New System.Drawing.Point(8, 24)
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(128, 64)
        Me.picMap.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMap.TabIndex = 5
        Me.picMap.TabStop = False
        '
        'pnlOffset
        '
        Me.pnlOffset.BackColor = System.Drawing.Color.Black
        Me.pnlOffset.Controls.Add(Me.picLittleMap)
        Me.pnlOffset.Location = New System.Drawing.Point(8, 92)
        Me.pnlOffset.Name = "pnlOffset"
        Me.pnlOffset.Size = New System.Drawing.Size(128, 32)
        Me.pnlOffset.TabIndex = 6
        '
        'picLittleMap
        '
        Me.picLittleMap.BackColor = System.Drawing.Color.Transparent
        Me.picLittleMap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLittleMap.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.picLittleMap.Location = New System.Drawing.Point(0, 0)
        Me.picLittleMap.Name = "picLittleMap"
        Me.picLittleMap.Size = New System.Drawing.Size(64, 32)
        Me.picLittleMap.TabIndex = 0
        Me.picLittleMap.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PictureBox1.Location = New System.Drawing.Point(144, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1, 116)
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(152, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Subscreen map"
        '
        'picSubMap
        '
        Me.picSubMap.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.picSubMap.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picSubMap.Location = New System.Drawing.Point(152, 24)
        Me.picSubMap.Name = "picSubMap"
        Me.picSubMap.Size = New System.Drawing.Size(128, 64)
        Me.picSubMap.TabIndex = 9
        Me.picSubMap.TabStop = False
        '
        'pnlSSOffset
        '
        Me.pnlSSOffset.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.pnlSSOffset.Controls.Add(Me.picSubmapOffset)
        Me.pnlSSOffset.Location = New System.Drawing.Point(152, 92)
        Me.pnlSSOffset.Name = "pnlSSOffset"
        Me.pnlSSOffset.Size = New System.Drawing.Size(128, 32)
        Me.pnlSSOffset.TabIndex = 10
        '
        'picSubmapOffset
        '
        Me.picSubmapOffset.BackColor = System.Drawing.Color.Transparent
        Me.picSubmapOffset.Cursor = System.Windows.Forms.Cursors.SizeWE
        Me.picSubmapOffset.Location = New System.Drawing.Point(0, 0)
        Me.picSubmapOffset.Name = "picSubmapOffset"
        Me.picSubmapOffset.Size = New System.Drawing.Size(64, 32)
        Me.picSubmapOffset.TabIndex = 0
        Me.picSubmapOffset.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PictureBox2.Location = New System.Drawing.Point(8, 132)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(280, 1)
        Me.PictureBox2.TabIndex = 11
        Me.PictureBox2.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 140)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(114, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "Enemy and boss groups"
        '
        'EnemyGroupToggler
        '
        Me.EnemyGroupToggler.Image = CType(resources.GetObject("EnemyGroupToggler.Image"), System.Drawing.Image)
        Me.EnemyGroupToggler.Location = New System.Drawing.Point(8, 156)
        Me.EnemyGroupToggler.Name = "EnemyGroupToggler"
        Me.EnemyGroupToggler.Size = New System.Drawing.Size(32, 32)
        Me.EnemyGroupToggler.StateCount = 3
        Me.EnemyGroupToggler.TabIndex = 13
        '
        'BossGroupToggler
        '
        Me.BossGroupToggler.Image = CType(resources.GetObject("BossGroupToggler.Image"), System.Drawing.Image)
        Me.BossGroupToggler.Location = New System.Drawing.Point(44, 156)
        Me.BossGroupToggler.Name = "BossGroupToggler"
        Me.BossGroupToggler.Size = New System.Drawing.Size(32, 32)
        Me.BossGroupToggler.StateCount = 3
        Me.BossGroupToggler.TabIndex = 14
        '
        'cmnItem
        '
        Me.cmnItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmnItemList, Me.cmnItemMap})
        '
        'cmnItemList
        '
        Me.cmnItemList.Index = 0
        Me.cmnItemList.OwnerDraw = True
        Me.cmnItemList.Text = "Items"
        '
        'cmnItemMap
        '
        Me.cmnItemMap.Index = 1
        Me.cmnItemMap.OwnerDraw = True
        Me.cmnItemMap.Text = "Layouts"
        '
        'imlMain
        '
        Me.imlMain.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imlMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlMain.TransparentColor = System.Drawing.Color.Transparent
        '
        'FlagTips
        '
        Me.FlagTips.SetToolTip(Me.picEnemies, "Enemies: click to edit")
        Me.FlagTips.SetToolTip(Me.chkDark, "Dark room")
        Me.FlagTips.SetToolTip(Me.chkBlock, "Block can be pushed")
        Me.FlagTips.SetToolTip(Me.tglSound, "Boss sound")
        Me.FlagTips.SetToolTip(Me.tglBorderPalette, "Border palette")
        Me.FlagTips.SetToolTip(Me.tglItemPos, "Item position")
        Me.FlagTips.SetToolTip(Me.picItem, "Room item: click to choose")
        Me.FlagTips.SetToolTip(Me.OptionToggler, "Room option")
        Me.FlagTips.SetToolTip(Me.picHiddenStair, "Pushing the block uncovers stairs")
        Me.FlagTips.SetToolTip(Me.lblStart, "Start room")
        Me.FlagTips.SetToolTip(Me.lblBoss, "Boss room")
        Me.FlagTips.SetToolTip(Me.lblCompass, "Compass points here")
        Me.FlagTips.SetToolTip(Me.picMap, "Click to edit the level map")
        Me.FlagTips.SetToolTip(Me.picLittleMap, "Drag to move the level map")
        Me.FlagTips.SetToolTip(Me.picSubmapOffset, "Drag to move the subscreen map")
        Me.FlagTips.SetToolTip(Me.EnemyGroupToggler, "Enemy group")
        Me.FlagTips.SetToolTip(Me.BossGroupToggler, "Boss group")
        '
        'FileWatcher
        '
        Me.FileWatcher.EnableRaisingEvents = True
        Me.FileWatcher.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FileWatcher.SynchronizingObject = Me
        '
        'FileChangedPanel
        '
        Me.FileChangedPanel.BackColor = System.Drawing.SystemColors.Info
        Me.FileChangedPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FileChangedPanel.Controls.Add(Me.Label5)
        Me.FileChangedPanel.Controls.Add(Me.ReloadChangedFileButton)
        Me.FileChangedPanel.Controls.Add(Me.IgnoreChangedFileButton)
        Me.FileChangedPanel.Location = New System.Drawing.Point(0, 28)
        Me.FileChangedPanel.Name = "FileChangedPanel"
        Me.FileChangedPanel.Size = New System.Drawing.Size(680, 60)
        Me.FileChangedPanel.TabIndex = 30
        Me.FileChangedPanel.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(300, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "The file was changed outside the editor. Reload it?"
        '
        'ReloadChangedFileButton
        '
        Me.ReloadChangedFileButton.Location = New System.Drawing.Point(512, 28)
        Me.ReloadChangedFileButton.Name = "ReloadChangedFileButton"
        Me.ReloadChangedFileButton.Size = New System.Drawing.Size(75, 23)
        Me.ReloadChangedFileButton.TabIndex = 1
        Me.ReloadChangedFileButton.Text = "Reload"
        Me.ReloadChangedFileButton.UseVisualStyleBackColor = True
        '
        'IgnoreChangedFileButton
        '
        Me.IgnoreChangedFileButton.Location = New System.Drawing.Point(593, 28)
        Me.IgnoreChangedFileButton.Name = "IgnoreChangedFileButton"
        Me.IgnoreChangedFileButton.Size = New System.Drawing.Size(75, 23)
        Me.IgnoreChangedFileButton.TabIndex = 2
        Me.IgnoreChangedFileButton.Text = "Ignore"
        Me.IgnoreChangedFileButton.UseVisualStyleBackColor = True
        '
        'SplashLogo
        '
        Me.SplashLogo.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.SplashLogo.Image = CType(resources.GetObject("SplashLogo.Image"), System.Drawing.Image)
        Me.SplashLogo.Location = New System.Drawing.Point(0, 28)
        Me.SplashLogo.Name = "SplashLogo"
        Me.SplashLogo.Size = New System.Drawing.Size(680, 192)
        Me.SplashLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.SplashLogo.TabIndex = 31
        Me.SplashLogo.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(976, 220)
        Me.Controls.Add(Me.SplashLogo)
        Me.Controls.Add(Me.FileChangedPanel)
        Me.Controls.Add(Me.ExtrasPanel)
        Me.Controls.Add(Me.itemsBox)
        Me.Controls.Add(Me.picHiddenStair)
        Me.Controls.Add(Me.OptionsLabel)
        Me.Controls.Add(Me.OptionToggler)
        Me.Controls.Add(Me.btnPlaceItem)
        Me.Controls.Add(Me.picItem)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tglItemPos)
        Me.Controls.Add(Me.tglborderColorOld)
        Me.Controls.Add(Me.tglBorderPalette)
        Me.Controls.Add(Me.tglSound)
        Me.Controls.Add(Me.chkBlock)
        Me.Controls.Add(Me.chkDark)
        Me.Controls.Add(Me.picDoorTop)
        Me.Controls.Add(Me.picDoorBottom)
        Me.Controls.Add(Me.picDoorLeft)
        Me.Controls.Add(Me.picDoorRight)
        Me.Controls.Add(Me.pnlCombos)
        Me.Controls.Add(Me.picRoom)
        Me.Controls.Add(Me.ScreenBorder)
        Me.Controls.Add(Me.picEnemies)
        Me.Controls.Add(Me.PassageItemDisplay)
        Me.Controls.Add(Me.btnGoToDest)
        Me.Controls.Add(Me.btnEditScreenStairs)
        Me.Controls.Add(Me.picTinyMap)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.lblHex)
        Me.Controls.Add(Me.CompositeMap)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dungeon Master"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.picTinyMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PassageItemDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picEnemies, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDoorTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDoorBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDoorLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDoorRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCombos.ResumeLayout(False)
        CType(Me.picItemSpot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MovableBlock, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemPos1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemPos2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemPos3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ItemPos4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScreenBorder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHiddenStair, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.itemsBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ExtrasPanel.ResumeLayout(False)
        Me.ExtrasPanel.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOffset.ResumeLayout(False)
        CType(Me.picLittleMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSubMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSSOffset.ResumeLayout(False)
        CType(Me.picSubmapOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FileWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FileChangedPanel.ResumeLayout(False)
        Me.FileChangedPanel.PerformLayout()
        CType(Me.SplashLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
