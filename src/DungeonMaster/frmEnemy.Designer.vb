Namespace DungeonMaster
Partial Class frmEnemy
	Inherits System.Windows.Forms.Form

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

	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents trkEnemyCount As System.Windows.Forms.TrackBar
    Friend WithEvents lblEnemyCount As System.Windows.Forms.Label
    Friend WithEvents picComplex As System.Windows.Forms.PictureBox
    Friend WithEvents picSimple As System.Windows.Forms.PictureBox
	Friend WithEvents picEnemy As System.Windows.Forms.PictureBox
	Friend WithEvents cmdDone As System.Windows.Forms.Button
	Friend WithEvents btn6 As System.Windows.Forms.RadioButton
	Friend WithEvents btn5 As System.Windows.Forms.RadioButton
	Friend WithEvents btn4 As System.Windows.Forms.RadioButton
	Friend WithEvents btn1 As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnemy))
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.picComplex = New System.Windows.Forms.PictureBox
		Me.picSimple = New System.Windows.Forms.PictureBox
		Me.trkEnemyCount = New System.Windows.Forms.TrackBar
		Me.lblEnemyCount = New System.Windows.Forms.Label
		Me.picEnemy = New System.Windows.Forms.PictureBox
		Me.cmdDone = New System.Windows.Forms.Button
		Me.btn6 = New System.Windows.Forms.RadioButton
		Me.btn5 = New System.Windows.Forms.RadioButton
		Me.btn4 = New System.Windows.Forms.RadioButton
		Me.btn1 = New System.Windows.Forms.RadioButton
		Me.Panel1.SuspendLayout()
		CType(Me.picComplex, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picSimple, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.trkEnemyCount, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.picEnemy, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Panel1
		'
		Me.Panel1.AutoScroll = True
		Me.Panel1.BackColor = System.Drawing.Color.Black
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel1.Controls.Add(Me.picComplex)
		Me.Panel1.Location = New System.Drawing.Point(144, 8)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(152, 288)
		Me.Panel1.TabIndex = 0
		'
		'picComplex
		'
		Me.picComplex.Image = CType(resources.GetObject("picComplex.Image"), System.Drawing.Image)
		Me.picComplex.Location = New System.Drawing.Point(0, 0)
		Me.picComplex.Name = "picComplex"
		Me.picComplex.Size = New System.Drawing.Size(128, 1024)
		Me.picComplex.TabIndex = 1
		Me.picComplex.TabStop = False
		'
		'picSimple
		'
		Me.picSimple.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picSimple.Image = CType(resources.GetObject("picSimple.Image"), System.Drawing.Image)
		Me.picSimple.Location = New System.Drawing.Point(8, 8)
		Me.picSimple.Name = "picSimple"
		Me.picSimple.Size = New System.Drawing.Size(132, 132)
		Me.picSimple.TabIndex = 1
		Me.picSimple.TabStop = False
		'
		'trkEnemyCount
		'
		Me.trkEnemyCount.AutoSize = False
		Me.trkEnemyCount.LargeChange = 2
		Me.trkEnemyCount.Location = New System.Drawing.Point(4, 327)
		Me.trkEnemyCount.Maximum = 3
		Me.trkEnemyCount.Name = "trkEnemyCount"
		Me.trkEnemyCount.Size = New System.Drawing.Size(128, 32)
		Me.trkEnemyCount.TabIndex = 4
		Me.trkEnemyCount.TickStyle = System.Windows.Forms.TickStyle.None
		Me.trkEnemyCount.Visible = False
		'
		'lblEnemyCount
		'
		Me.lblEnemyCount.Location = New System.Drawing.Point(12, 311)
		Me.lblEnemyCount.Name = "lblEnemyCount"
		Me.lblEnemyCount.Size = New System.Drawing.Size(112, 16)
		Me.lblEnemyCount.TabIndex = 5
		Me.lblEnemyCount.Text = "Enemy Count: 1"
		Me.lblEnemyCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.lblEnemyCount.Visible = False
		'
		'picEnemy
		'
		Me.picEnemy.BackColor = System.Drawing.Color.Black
		Me.picEnemy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picEnemy.Location = New System.Drawing.Point(8, 210)
		Me.picEnemy.Name = "picEnemy"
		Me.picEnemy.Size = New System.Drawing.Size(132, 48)
		Me.picEnemy.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
		Me.picEnemy.TabIndex = 7
		Me.picEnemy.TabStop = False
		'
		'cmdDone
		'
		Me.cmdDone.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdDone.Location = New System.Drawing.Point(8, 264)
		Me.cmdDone.Name = "cmdDone"
		Me.cmdDone.Size = New System.Drawing.Size(132, 32)
		Me.cmdDone.TabIndex = 8
		Me.cmdDone.Text = "Done"
		'
		'btn6
		'
		Me.btn6.Appearance = System.Windows.Forms.Appearance.Button
		Me.btn6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn6.Location = New System.Drawing.Point(104, 146)
		Me.btn6.Name = "btn6"
		Me.btn6.Size = New System.Drawing.Size(23, 23)
		Me.btn6.TabIndex = 16
		Me.btn6.Text = "8"
		Me.btn6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.btn6.UseVisualStyleBackColor = True
		'
		'btn5
		'
		Me.btn5.Appearance = System.Windows.Forms.Appearance.Button
		Me.btn5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn5.Location = New System.Drawing.Point(75, 146)
		Me.btn5.Name = "btn5"
		Me.btn5.Size = New System.Drawing.Size(23, 23)
		Me.btn5.TabIndex = 15
		Me.btn5.Text = "6"
		Me.btn5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.btn5.UseVisualStyleBackColor = True
		'
		'btn4
		'
		Me.btn4.Appearance = System.Windows.Forms.Appearance.Button
		Me.btn4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn4.Location = New System.Drawing.Point(46, 146)
		Me.btn4.Name = "btn4"
		Me.btn4.Size = New System.Drawing.Size(23, 23)
		Me.btn4.TabIndex = 14
		Me.btn4.Text = "5"
		Me.btn4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.btn4.UseVisualStyleBackColor = True
		'
		'btn1
		'
		Me.btn1.Appearance = System.Windows.Forms.Appearance.Button
		Me.btn1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.btn1.Location = New System.Drawing.Point(17, 146)
		Me.btn1.Name = "btn1"
		Me.btn1.Size = New System.Drawing.Size(23, 23)
		Me.btn1.TabIndex = 13
		Me.btn1.Text = "3"
		Me.btn1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.btn1.UseVisualStyleBackColor = True
		'
		'frmEnemy
		'
		Me.AcceptButton = Me.cmdDone
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(304, 303)
		Me.Controls.Add(Me.btn6)
		Me.Controls.Add(Me.btn5)
		Me.Controls.Add(Me.btn4)
		Me.Controls.Add(Me.btn1)
		Me.Controls.Add(Me.cmdDone)
		Me.Controls.Add(Me.picEnemy)
		Me.Controls.Add(Me.lblEnemyCount)
		Me.Controls.Add(Me.trkEnemyCount)
		Me.Controls.Add(Me.picSimple)
		Me.Controls.Add(Me.Panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmEnemy"
		Me.ShowInTaskbar = False
		Me.Text = "Enemies"
		Me.Panel1.ResumeLayout(False)
		CType(Me.picComplex, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picSimple, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.trkEnemyCount, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.picEnemy, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace
