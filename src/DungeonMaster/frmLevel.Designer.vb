Namespace DungeonMaster
Partial Class frmLevel
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents radSubOffset As System.Windows.Forms.RadioButton
    Friend WithEvents radOffset As System.Windows.Forms.RadioButton
    Friend WithEvents radCompass As System.Windows.Forms.RadioButton
    Friend WithEvents radStart As System.Windows.Forms.RadioButton
    Friend WithEvents radBoss As System.Windows.Forms.RadioButton

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLevel))
        Me.radSubOffset = New System.Windows.Forms.RadioButton()
        Me.radOffset = New System.Windows.Forms.RadioButton()
        Me.radCompass = New System.Windows.Forms.RadioButton()
        Me.radStart = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.radBoss = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'radSubOffset
        '
        Me.radSubOffset.Location = New System.Drawing.Point(120, 280)
        Me.radSubOffset.Name = "radSubOffset"
        Me.radSubOffset.Size = New System.Drawing.Size(128, 24)
        Me.radSubOffset.TabIndex = 14
        Me.radSubOffset.Text = "Subscreen Offset"
        '
        'radOffset
        '
        Me.radOffset.Location = New System.Drawing.Point(248, 280)
        Me.radOffset.Name = "radOffset"
        Me.radOffset.Size = New System.Drawing.Size(128, 24)
        Me.radOffset.TabIndex = 15
        Me.radOffset.Text = "Underworld Offset"
        '
        'radCompass
        '
        Me.radCompass.Location = New System.Drawing.Point(248, 304)
        Me.radCompass.Name = "radCompass"
        Me.radCompass.Size = New System.Drawing.Size(128, 24)
        Me.radCompass.TabIndex = 17
        Me.radCompass.Text = "Compass"
        '
        'radStart
        '
        Me.radStart.Checked = True
        Me.radStart.Location = New System.Drawing.Point(120, 304)
        Me.radStart.Name = "radStart"
        Me.radStart.Size = New System.Drawing.Size(128, 24)
        Me.radStart.TabIndex = 16
        Me.radStart.TabStop = True
        Me.radStart.Text = "Start Point"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(112, 264)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 16)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "[Contol + Arrows] Move:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label4.UseMnemonic = False
        '
        'radBoss
        '
        Me.radBoss.Location = New System.Drawing.Point(120, 328)
        Me.radBoss.Name = "radBoss"
        Me.radBoss.Size = New System.Drawing.Size(128, 24)
        Me.radBoss.TabIndex = 20
        Me.radBoss.Text = "Boss Room"
        '
        'frmLevel
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 360)
        Me.Controls.Add(Me.radBoss)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.radCompass)
        Me.Controls.Add(Me.radStart)
        Me.Controls.Add(Me.radOffset)
        Me.Controls.Add(Me.radSubOffset)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLevel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Quest 1 #1 [Level 1]"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
