' Turns left-button drags on an attached control into moves of whole grid cells. DragValues holds
' a cell coordinate clamped between MinValues and MaxValues, and the control is placed at that
' coordinate times GridSize. Each mouse move converts the pointer's offset from the press point
' into cells, clamps it, applies it per enabled axis, repositions the control and raises
' ValueChanged. Because the control moves too, the press point stays a valid reference for later
' moves.
Namespace DungeonMaster

    Partial Public Class Dragger

        Inherits System.ComponentModel.Component

        Private WithEvents _Control As Control

        Public Event ValueChanged(ByVal sender As Dragger, ByVal Value As Point)

        Public Property Control() As Control
            Get
                Return _Control
            End Get
            Set(ByVal Value As Control)
                _Control = Value
            End Set
        End Property

        Private DragStart As Point
        Private BaseLocation As Point
        Private DragValues As Point

        Public Property DragBaseLocation() As Point
            Get
                Return BaseLocation
            End Get
            Set(ByVal Value As Point)
                BaseLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' GridSize width and height divide pixel offsets, so both must be nonzero before any drag.
        ''' </summary>
        Private _Grid As Size, _Max As Point, _Min As Point

        Public Property GridSize() As Size
            Get
                Return _Grid
            End Get
            Set(ByVal Value As Size)
                _Grid = Value
            End Set
        End Property

        Public Property MaxValues() As Point
            Get
                Return _Max
            End Get
            Set(ByVal Value As Point)
                _Max = Value
            End Set
        End Property

        Public Property MinValues() As Point
            Get
                Return _Min
            End Get
            Set(ByVal Value As Point)
                _Min = Value
            End Set
        End Property

        Private Sub _Control_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _Control.MouseDown
            If e.Button = MouseButtons.Left Then
                DragStart = e.Location
                BaseLocation = _Control.Location
            End If
        End Sub

        ''' <summary>
        ''' With an 8x8 grid and a press at x 2, the pointer at x 19 gives (19 - 2) \ 8 = 2 cells.
        ''' Truncation toward zero means a leftward move needs a full cell past the press point
        ''' before it registers.
        ''' </summary>
        Private Sub _Control_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _Control.MouseMove

            If e.Button = MouseButtons.Left Then

                Dim xd As Integer = (e.X - DragStart.X) \ _Grid.Width
                Dim yd As Integer = (e.Y - DragStart.Y) \ _Grid.Height

                ' Shrinks the step so the resulting value stays within Min and Max on each axis.
                If ((DragValues.X + xd) < _Min.X) Then
                    xd = _Min.X - DragValues.X
                End If
                If ((DragValues.X + xd) > _Max.X) Then
                    xd = _Max.X - DragValues.X
                End If
                If ((DragValues.Y + yd) < _Min.Y) Then
                    yd = _Min.Y - DragValues.Y
                End If
                If ((DragValues.Y + yd) > _Max.Y) Then
                    yd = _Max.Y - DragValues.Y
                End If
                ' A disabled axis ignores the step and keeps its value.
                If _ScrollX Then DragValues.X += xd
                If _ScrollY Then DragValues.Y += yd

                PositionControl()

                ' Raised on every left-button move, even when the value did not change.
                RaiseEvent ValueChanged(Me, DragValues)

            End If

        End Sub

        Private Sub PositionControl()
            _Control.Left = (DragValues.X * GridSize.Width)
            _Control.Top = (DragValues.Y * GridSize.Height)
        End Sub

        ''' <summary>
        ''' Setting Value places the control at once without raising ValueChanged or clamping.
        ''' </summary>
        Public Property Value() As Point
            Get
                Return DragValues
            End Get
            Set(ByVal Value As Point)
                DragValues = Value
                PositionControl()
            End Set
        End Property

        Private _ScrollX As Boolean = True

        Public Property ScrollX() As Boolean
            Get
                Return _ScrollX
            End Get
            Set(ByVal Value As Boolean)
                ' Turning an axis on or off resets that coordinate to 0, but the control is not
                ' moved until the next drag or Value assignment.
                _ScrollX = Value
                DragValues.X = 0
            End Set
        End Property

        Private _ScrollY As Boolean = True

        Public Property ScrollY() As Boolean
            Get
                Return _ScrollY
            End Get
            Set(ByVal Value As Boolean)
                _ScrollY = Value
                DragValues.Y = 0
            End Set
        End Property

    End Class

End Namespace
