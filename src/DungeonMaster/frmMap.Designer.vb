Namespace DungeonMaster
Partial Class frmMap
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmnItemProps As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuVertical As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCompressed As System.Windows.Forms.MenuItem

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
    Friend WithEvents lblBG As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSubtract As System.Windows.Forms.Button
    Friend WithEvents lblFreeSpace As System.Windows.Forms.Label
    Friend WithEvents btnAddItem As System.Windows.Forms.Button
    Friend WithEvents btnRemoveItem As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMap))
        Me.lblBG = New System.Windows.Forms.Label()
        Me.lblFreeSpace = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnSubtract = New System.Windows.Forms.Button()
        Me.btnAddItem = New System.Windows.Forms.Button()
        Me.btnRemoveItem = New System.Windows.Forms.Button()
        Me.cmnItemProps = New System.Windows.Forms.ContextMenu()
        Me.mnuVertical = New System.Windows.Forms.MenuItem()
        Me.mnuCompressed = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'lblBG
        '
        Me.lblBG.BackColor = System.Drawing.Color.Black
        Me.lblBG.Location = New System.Drawing.Point(0, 0)
        Me.lblBG.Name = "lblBG"
        Me.lblBG.Size = New System.Drawing.Size(139, 74)
        Me.lblBG.TabIndex = 0
        '
        'lblFreeSpace
        '
        Me.lblFreeSpace.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFreeSpace.ForeColor = System.Drawing.Color.FromArgb((CType(0, Byte)), (CType(0, Byte)), (CType(192, Byte)))
        Me.lblFreeSpace.Location = New System.Drawing.Point(0, 74)
        Me.lblFreeSpace.Name = "lblFreeSpace"
        Me.lblFreeSpace.Size = New System.Drawing.Size(139, 15)
        Me.lblFreeSpace.TabIndex = 1
        Me.lblFreeSpace.Text = "Free Space:  00"
        Me.lblFreeSpace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAdd
        '
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAdd.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Location = New System.Drawing.Point(40, 96)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(24, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "+"
        '
        'btnSubtract
        '
        Me.btnSubtract.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSubtract.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSubtract.Location = New System.Drawing.Point(8, 96)
        Me.btnSubtract.Name = "btnSubtract"
        Me.btnSubtract.Size = New System.Drawing.Size(24, 23)
        Me.btnSubtract.TabIndex = 3
        Me.btnSubtract.Text = "-"
        '
        'btnAddItem
        '
        Me.btnAddItem.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnAddItem.Location = New System.Drawing.Point(72, 96)
        Me.btnAddItem.Name = "btnAddItem"
        Me.btnAddItem.Size = New System.Drawing.Size(40, 23)
        Me.btnAddItem.TabIndex = 5
        Me.btnAddItem.Text = "Add"
        '
        'btnRemoveItem
        '
        Me.btnRemoveItem.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRemoveItem.Location = New System.Drawing.Point(120, 96)
        Me.btnRemoveItem.Name = "btnRemoveItem"
        Me.btnRemoveItem.Size = New System.Drawing.Size(56, 23)
        Me.btnRemoveItem.TabIndex = 4
        Me.btnRemoveItem.Text = "Remove"
        '
        'cmnItemProps
        '
        Me.cmnItemProps.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuVertical, Me.mnuCompressed})
        '
        'mnuVertical
        '
        Me.mnuVertical.Index = 0
        Me.mnuVertical.Text = "Vertical"
        '
        'mnuCompressed
        '
        Me.mnuCompressed.Index = 1
        Me.mnuCompressed.Text = "Compressed"
        '
        'frmMap
        '
        Me.AutoScale = False
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(186, 125)
        Me.Controls.Add(Me.btnAddItem)
        Me.Controls.Add(Me.btnRemoveItem)
        Me.Controls.Add(Me.btnSubtract)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lblFreeSpace)
        Me.Controls.Add(Me.lblBG)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMap"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dungeon Map"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
