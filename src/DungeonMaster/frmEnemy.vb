' Lets the user pick an enemy sprite and a group size, and previews the group in a 64×32 bitmap. A
' click on picSimple picks a cell of its 8×8 grid. A click on picComplex picks a row of the shared
' EnemyList strip. The size index 0–3, set by the buttons or the trackbar, means 3, 5, 6 or 8
' enemies. Every change redraws through DrawEnemies before picEnemy is refreshed.
Option Explicit On 
Option Strict On

Imports System.IO
Imports System.Reflection

Namespace DungeonMaster
Public Class frmEnemy

#Region "Properties"
	''' <summary>
	''' Two rows of four 16-pixel cells, enough for the largest total of 8.
	''' </summary>
	Private bmpEnemies As New Bitmap(4 * 16, 2 * 16)
	Private gEnemies As Graphics = Graphics.FromImage(bmpEnemies)

	Private Shared bEnemySrc As Bitmap
	Shared Sub New()
		bEnemySrc = frmMain.GetResourceImage("EnemyList")
	End Sub

	Public Property AltEnemyFlag() As Boolean
		Get
			Return _AltEnemyFlag
		End Get
		Set(ByVal Value As Boolean)
			_AltEnemyFlag = Value
			Me.DrawEnemies()
		End Set
	End Property
	Private _AltEnemyFlag As Boolean
	Public Property EnemyNumber() As Integer
		Get
			Return _EnemyNumber
		End Get
		Set(ByVal Value As Integer)
			_EnemyNumber = Value
			Me.DrawEnemies()
		End Set
	End Property
	Private _EnemyNumber As Integer
	Public Property EnemyCount() As Integer
		Get
			Return _EnemyCount
		End Get
		Set(ByVal Value As Integer)
			_EnemyCount = Value
			' Only the trackbar follows this setter; the radio buttons and the label change only
			' through SetEnemyCount.
			Me.trkEnemyCount.Value = Value
			Me.DrawEnemies()
		End Set
	End Property
	Private _EnemyCount As Integer

	''' <summary>
	''' An index outside 0–3 falls through to 0, and DrawEnemies then draws nothing.
	''' </summary>
	Public ReadOnly Property EnemyTotal() As Integer
		Get
			Select Case _EnemyCount
				Case 0
					Return 3
				Case 1
					Return 5
				Case 2
					Return 6
				Case 3
					Return 8
			End Select
		End Get
	End Property

	Public ReadOnly Property EnemyImage() As Bitmap
		Get
			Return bmpEnemies
		End Get
	End Property
#End Region

#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
	End Sub
#End Region

	''' <summary>
	''' Updates only the buttons and label; callers store _EnemyCount themselves.
	''' </summary>
	Sub SetEnemyCount(ByVal Value As Integer)
		Me.lblEnemyCount.Text = "Enemy Count: "

		Select Case Value
			Case 0 : Me.btn1.Checked = True
			Case 1 : Me.btn4.Checked = True
			Case 2 : Me.btn5.Checked = True
			Case 3 : Me.btn6.Checked = True
		End Select

		Select Case Value
			Case 0 : Me.lblEnemyCount.Text &= "3"
			Case 1 : Me.lblEnemyCount.Text &= "5"
			Case 2 : Me.lblEnemyCount.Text &= "6"
			Case 3 : Me.lblEnemyCount.Text &= "8"
		End Select
	End Sub

    Private Sub Enemies_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' picEnemy shows this same bitmap object, so later redraws appear once it is refreshed or
		' invalidated.
		Me.picEnemy.Image = bmpEnemies
    End Sub

	Function SimpEnemies() As Image
		Return Me.picSimple.Image
	End Function

	Function CompEnemies() As Image
		Return Me.picComplex.Image
	End Function

	Private Sub picComplex_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picComplex.MouseDown
		Me._AltEnemyFlag = True
		' Each 16-pixel row is one enemy, e.g. Y=37 gives 2.
		Me.EnemyNumber = e.Y \ 16

		Me.DrawEnemies()
		Me.picEnemy.Invalidate()
	End Sub

	Private Sub picSimple_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picSimple.MouseDown
		If e.X >= 0 And e.X < 8 * 16 And e.Y >= 0 And e.Y < 8 * 16 Then
			Me._AltEnemyFlag = False
			' Column plus row times eight, e.g. X=40, Y=20 gives 2 + 8 = 10. The field is set
			' directly so the picture is drawn once.
			Me._EnemyNumber = e.X \ 16 + (e.Y \ 16) * 8

			Me.DrawEnemies()
			Me.picEnemy.Refresh()
		End If
	End Sub

	''' <summary>
	''' Runs on Click despite its name, as do the three handlers below.
	''' </summary>
	Private Sub btn1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1.Click
		Me.SetEnemyCount(0)
		Me._EnemyCount = 0

		Me.DrawEnemies()
		Me.picEnemy.Refresh()
	End Sub

	Private Sub btn4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn4.Click
		Me.SetEnemyCount(1)
		Me._EnemyCount = 1

		Me.DrawEnemies()
		Me.picEnemy.Refresh()
	End Sub

	Private Sub btn5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn5.Click
		Me.SetEnemyCount(2)
		Me._EnemyCount = 2

		Me.DrawEnemies()
		Me.picEnemy.Refresh()
	End Sub

	Private Sub btn6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn6.Click
		Me.SetEnemyCount(3)
		Me._EnemyCount = 3

		Me.DrawEnemies()
		Me.picEnemy.Refresh()
	End Sub

	Private Sub trkEnemyCount_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkEnemyCount.Scroll
		Me.SetEnemyCount(Me.trkEnemyCount.Value)
		Me._EnemyCount = trkEnemyCount.Value

		Me.DrawEnemies()
		Me.picEnemy.Refresh()
	End Sub

	Private Sub cmdDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDone.Click
		Me.Close()
	End Sub

	Private Sub Enemies_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Closing a modal window ends its loop and keeps the form (Mono leaves the other windows
		' disabled when a modal window is only hidden). Otherwise closing is cancelled and the form
		' hidden, so the form and its choice stay readable by the caller.
		If Me.Modal Then Exit Sub
		e.Cancel = True
		Me.Hide()
	End Sub

#Region "Drawing"
	''' <summary>
	''' Alt mode starts at column 0 of row _EnemyNumber and moves srcRect one frame right per enemy,
	''' carrying on across both rows. Simple mode repeats the one cell chosen on picSimple.
	''' </summary>
	Public Sub DrawEnemies()
		gEnemies.Clear(Color.Black)
		Dim srcRect As Rectangle = New Rectangle(0, 0, 16, 16)
		Dim dstRect As Rectangle = New Rectangle(0, 0, 16, 16)

		Dim srcImage As Image
		If Me._AltEnemyFlag = True Then
			srcImage = bEnemySrc
			srcRect.Y = Me._EnemyNumber * 16
		Else
			srcImage = Me.picSimple.Image
			srcRect.X = (Me._EnemyNumber Mod 8) * 16
			srcRect.Y = (Me._EnemyNumber \ 8) * 16
		End If

		' The top row holds at most four enemies; a total of 6 puts 4 here and 2 below.
		For i As Integer = 0 To Math.Min(3, Me.EnemyTotal - 1)
			gEnemies.DrawImage(srcImage, dstRect, srcRect, GraphicsUnit.Pixel)
			dstRect.X += 16
			If _AltEnemyFlag = True Then
				srcRect.X += 16
			End If
		Next
		dstRect.X = 0 : dstRect.Y = 16
		For i As Integer = 4 To Me.EnemyTotal - 1
			gEnemies.DrawImage(srcImage, dstRect, srcRect, GraphicsUnit.Pixel)
			dstRect.X += 16
			If _AltEnemyFlag = True Then
				srcRect.X += 16
			End If
		Next
	End Sub
#End Region

End Class
End Namespace
