' Pairs a label with a tile position and places it on an 8-pixel grid offset by (2, 6); X and Y
' are stored swapped in the point.
Option Explicit On

Imports System.Windows.Forms

Namespace DungeonMaster
Friend Structure TileInfo
	Public Label As Label
	Public Tile As PointB

	Sub Place()
		Me.Label.Left = (Me.Tile.Y - 2) * 8
		Me.Label.Top = (Me.Tile.X - 6) * 8
	End Sub
	Property X() As Integer 'Can´t represent as point: that would be wrong.
		Get
			Return Me.Tile.Y
		End Get
		Set(ByVal Value As Integer)
			Me.Tile.Y = Value
		End Set
	End Property
	Property Y() As Integer
		Get
			Return Me.Tile.X
		End Get
		Set(ByVal Value As Integer)
			Me.Tile.X = Value
		End Set
	End Property

	''' <summary>
	''' Clamps X to 2–13 and Y to 6–12, so Place then gives Left 0–88 and Top 0–48.
	''' </summary>
	Sub EnsureOnScreen()
		If Me.X < 2 Then Me.X = 2
		If Me.Y < 6 Then Me.Y = 6
		If Me.X > 13 Then Me.X = 13
		If Me.Y > 12 Then Me.Y = 12
	End Sub
End Structure
End Namespace
