Namespace DungeonMaster
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HelpForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HelpForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Toolbar = New System.Windows.Forms.ToolStrip
        Me.btnAbout = New System.Windows.Forms.ToolStripButton
        Me.btnGettingStarted = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnEditingNotes = New System.Windows.Forms.ToolStripButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.HelpText = New System.Windows.Forms.RichTextBox
        Me.btnMapEditing = New System.Windows.Forms.ToolStripButton
        Me.Toolbar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "documents_16.gif")
        '
        'Toolbar
        '
        Me.Toolbar.Dock = System.Windows.Forms.DockStyle.Left
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAbout, Me.btnGettingStarted, Me.ToolStripSeparator1, Me.btnEditingNotes, Me.btnMapEditing})
        Me.Toolbar.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar.Name = "Toolbar"
        Me.Toolbar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.Toolbar.Size = New System.Drawing.Size(108, 425)
        Me.Toolbar.TabIndex = 0
        Me.Toolbar.Text = "ToolStrip1"
        '
        'btnAbout
        '
        Me.btnAbout.Image = CType(resources.GetObject("btnAbout.Image"), System.Drawing.Image)
        Me.btnAbout.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(105, 20)
        Me.btnAbout.Text = "About"
        '
        'btnGettingStarted
        '
        Me.btnGettingStarted.Image = CType(resources.GetObject("btnGettingStarted.Image"), System.Drawing.Image)
        Me.btnGettingStarted.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGettingStarted.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGettingStarted.Name = "btnGettingStarted"
        Me.btnGettingStarted.Size = New System.Drawing.Size(105, 20)
        Me.btnGettingStarted.Text = "Getting Started"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(105, 6)
        '
        'btnEditingNotes
        '
        Me.btnEditingNotes.Image = CType(resources.GetObject("btnEditingNotes.Image"), System.Drawing.Image)
        Me.btnEditingNotes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEditingNotes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEditingNotes.Name = "btnEditingNotes"
        Me.btnEditingNotes.Size = New System.Drawing.Size(105, 20)
        Me.btnEditingNotes.Text = "Editing Notes"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.Panel1.Controls.Add(Me.HelpText)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(108, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel1.Size = New System.Drawing.Size(595, 425)
        Me.Panel1.TabIndex = 1
        '
        'HelpText
        '
        Me.HelpText.BackColor = System.Drawing.SystemColors.Window
        Me.HelpText.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.HelpText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpText.Location = New System.Drawing.Point(1, 1)
        Me.HelpText.Name = "HelpText"
        Me.HelpText.ReadOnly = True
        Me.HelpText.Size = New System.Drawing.Size(593, 423)
        Me.HelpText.TabIndex = 2
        Me.HelpText.Text = ""
        '
        'btnMapEditing
        '
        Me.btnMapEditing.Image = CType(resources.GetObject("btnMapEditing.Image"), System.Drawing.Image)
        Me.btnMapEditing.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMapEditing.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMapEditing.Name = "btnMapEditing"
        Me.btnMapEditing.Size = New System.Drawing.Size(105, 20)
        Me.btnMapEditing.Text = "Map Editing"
        '
        'HelpForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 425)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Toolbar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HelpForm"
        Me.Text = "About"
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnGettingStarted As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnEditingNotes As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HelpText As System.Windows.Forms.RichTextBox
    Friend WithEvents btnMapEditing As System.Windows.Forms.ToolStripButton
End Class
End Namespace
