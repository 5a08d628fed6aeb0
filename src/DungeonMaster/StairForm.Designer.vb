Namespace DungeonMaster
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class StairForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StairForm))
        Me.picRoom = New System.Windows.Forms.PictureBox
        Me.ExitPosition = New System.Windows.Forms.PictureBox
        Me.Tooltips = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMap = New System.Windows.Forms.Panel
        Me.picStairs1 = New System.Windows.Forms.PictureBox
        Me.picStairs0 = New System.Windows.Forms.PictureBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ItemSelection = New System.Windows.Forms.PictureBox
        Me.tglItemPos = New DungeonMaster.ImgToggler
        Me.PassageButton = New System.Windows.Forms.RadioButton
        Me.ItemButton = New System.Windows.Forms.RadioButton
        Me.btnReset = New System.Windows.Forms.Button
        CType(Me.picRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ExitPosition, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMap.SuspendLayout()
        CType(Me.picStairs1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picStairs0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.ItemSelection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picRoom
        '
        Me.picRoom.Image = CType(resources.GetObject("picRoom.Image"), System.Drawing.Image)
        Me.picRoom.Location = New System.Drawing.Point(12, 12)
        Me.picRoom.Name = "picRoom"
        Me.picRoom.Size = New System.Drawing.Size(256, 176)
        Me.picRoom.TabIndex = 5
        Me.picRoom.TabStop = False
        '
        'ExitPosition
        '
        Me.ExitPosition.Image = CType(resources.GetObject("ExitPosition.Image"), System.Drawing.Image)
        Me.ExitPosition.Location = New System.Drawing.Point(44, 44)
        Me.ExitPosition.Name = "ExitPosition"
        Me.ExitPosition.Size = New System.Drawing.Size(16, 16)
        Me.ExitPosition.TabIndex = 6
        Me.ExitPosition.TabStop = False
        '
        'pnlMap
        '
        Me.pnlMap.BackColor = System.Drawing.Color.Black
        Me.pnlMap.Controls.Add(Me.picStairs1)
        Me.pnlMap.Controls.Add(Me.picStairs0)
        Me.pnlMap.Location = New System.Drawing.Point(12, 280)
        Me.pnlMap.Name = "pnlMap"
        Me.pnlMap.Size = New System.Drawing.Size(128, 64)
        Me.pnlMap.TabIndex = 9
        '
        'picStairs1
        '
        Me.picStairs1.BackColor = System.Drawing.Color.Black
        Me.picStairs1.Image = CType(resources.GetObject("picStairs1.Image"), System.Drawing.Image)
        Me.picStairs1.Location = New System.Drawing.Point(68, 24)
        Me.picStairs1.Name = "picStairs1"
        Me.picStairs1.Size = New System.Drawing.Size(8, 8)
        Me.picStairs1.TabIndex = 67
        Me.picStairs1.TabStop = False
        Me.picStairs1.Tag = "1"
        '
        'picStairs0
        '
        Me.picStairs0.BackColor = System.Drawing.Color.Black
        Me.picStairs0.Image = CType(resources.GetObject("picStairs0.Image"), System.Drawing.Image)
        Me.picStairs0.Location = New System.Drawing.Point(0, 0)
        Me.picStairs0.Name = "picStairs0"
        Me.picStairs0.Size = New System.Drawing.Size(8, 8)
        Me.picStairs0.TabIndex = 66
        Me.picStairs0.TabStop = False
        Me.picStairs0.Tag = "0"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(193, 321)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 48
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.Controls.Add(Me.ItemSelection)
        Me.Panel1.Location = New System.Drawing.Point(12, 194)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 80)
        Me.Panel1.TabIndex = 49
        '
        'ItemSelection
        '
        Me.ItemSelection.BackColor = System.Drawing.Color.Transparent
        Me.ItemSelection.Image = CType(resources.GetObject("ItemSelection.Image"), System.Drawing.Image)
        Me.ItemSelection.Location = New System.Drawing.Point(0, 0)
        Me.ItemSelection.Name = "ItemSelection"
        Me.ItemSelection.Size = New System.Drawing.Size(20, 20)
        Me.ItemSelection.TabIndex = 50
        Me.ItemSelection.TabStop = False
        '
        'tglItemPos
        '
        Me.tglItemPos.BackgroundImage = CType(resources.GetObject("tglItemPos.BackgroundImage"), System.Drawing.Image)
        Me.tglItemPos.BoolState = False
        Me.tglItemPos.Image = CType(resources.GetObject("tglItemPos.Image"), System.Drawing.Image)
        Me.tglItemPos.Location = New System.Drawing.Point(178, 194)
        Me.tglItemPos.Name = "tglItemPos"
        Me.tglItemPos.Size = New System.Drawing.Size(32, 32)
        Me.tglItemPos.State = 0
        Me.tglItemPos.StateCount = 4
        Me.tglItemPos.TabIndex = 47
        Me.tglItemPos.Text = "ImgToggler1"
        '
        'PassageButton
        '
        Me.PassageButton.AutoSize = True
        Me.PassageButton.Location = New System.Drawing.Point(178, 232)
        Me.PassageButton.Name = "PassageButton"
        Me.PassageButton.Size = New System.Drawing.Size(66, 17)
        Me.PassageButton.TabIndex = 50
        Me.PassageButton.TabStop = True
        Me.PassageButton.Text = "Passage"
        Me.PassageButton.UseVisualStyleBackColor = True
        '
        'ItemButton
        '
        Me.ItemButton.AutoSize = True
        Me.ItemButton.Location = New System.Drawing.Point(178, 255)
        Me.ItemButton.Name = "ItemButton"
        Me.ItemButton.Size = New System.Drawing.Size(45, 17)
        Me.ItemButton.TabIndex = 51
        Me.ItemButton.TabStop = True
        Me.ItemButton.Text = "Item"
        Me.ItemButton.UseVisualStyleBackColor = True
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(193, 292)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(75, 23)
        Me.btnReset.TabIndex = 52
        Me.btnReset.Text = "Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'StairForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 359)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.ItemButton)
        Me.Controls.Add(Me.PassageButton)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlMap)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.tglItemPos)
        Me.Controls.Add(Me.ExitPosition)
        Me.Controls.Add(Me.picRoom)
        Me.Name = "StairForm"
        Me.Text = "Passage Editor"
        CType(Me.picRoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ExitPosition, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMap.ResumeLayout(False)
        CType(Me.picStairs1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picStairs0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.ItemSelection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picRoom As System.Windows.Forms.PictureBox
    Friend WithEvents ExitPosition As System.Windows.Forms.PictureBox
    Friend WithEvents Tooltips As System.Windows.Forms.ToolTip
    Friend WithEvents pnlMap As System.Windows.Forms.Panel
    Friend WithEvents picStairs1 As System.Windows.Forms.PictureBox
    Friend WithEvents picStairs0 As System.Windows.Forms.PictureBox
    Friend WithEvents tglItemPos As DungeonMaster.ImgToggler
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ItemSelection As System.Windows.Forms.PictureBox
    Friend WithEvents PassageButton As System.Windows.Forms.RadioButton
    Friend WithEvents ItemButton As System.Windows.Forms.RadioButton
    Friend WithEvents btnReset As System.Windows.Forms.Button
End Class
End Namespace
