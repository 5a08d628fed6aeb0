Namespace DungeonMaster
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayoutEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing Then
            gRenderedLayout.Dispose()
            gComboPaletteImage.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LayoutEditor))
        Me.LayoutDisplay = New System.Windows.Forms.PictureBox()
        Me.comboPalette = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        CType(Me.LayoutDisplay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.comboPalette, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutDisplay
        '
        Me.LayoutDisplay.Location = New System.Drawing.Point(12, 12)
        Me.LayoutDisplay.Name = "LayoutDisplay"
        Me.LayoutDisplay.Size = New System.Drawing.Size(192, 112)
        Me.LayoutDisplay.TabIndex = 0
        Me.LayoutDisplay.TabStop = False
        '
        'comboPalette
        '
        Me.comboPalette.Location = New System.Drawing.Point(210, 12)
        Me.comboPalette.Name = "comboPalette"
        Me.comboPalette.Size = New System.Drawing.Size(512, 112)
        Me.comboPalette.TabIndex = 1
        Me.comboPalette.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(728, 41)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "+"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(728, 12)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(22, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "-"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'LayoutEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 138)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.comboPalette)
        Me.Controls.Add(Me.LayoutDisplay)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayoutEditor"
        Me.Text = "LayoutEditor"
        CType(Me.LayoutDisplay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.comboPalette, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutDisplay As System.Windows.Forms.PictureBox
    Friend WithEvents comboPalette As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
End Namespace
