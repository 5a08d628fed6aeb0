' Lets the user drag the attached Control with the left mouse button, moving it in whole cells of
' GridSize pixels and keeping it inside Range. MouseDown records the grabbed cell in the control's
' own coordinates. MouseMove then moves the control by the cell offset and raises ControlDragged,
' and MouseUp ends the drag. DragPosition reads and writes the location in cells. GridSize must be
' nonzero before any mouse event or DragPosition use, because every conversion divides by it.
Namespace DungeonMaster

Public Class BetterDragger
    Inherits System.ComponentModel.Component

#Region " Properties "

    Private WithEvents _dragControl As System.Windows.Forms.Control
    Public Property Control() As System.Windows.Forms.Control
        Get
            Return _dragControl
        End Get
        Set(ByVal Value As System.Windows.Forms.Control)
            _dragControl = Value
        End Set
    End Property

    Private _gridSize As Integer
    Public Property GridSize() As Integer
        Get
            Return _gridSize
        End Get
        Set(ByVal Value As Integer)
            _gridSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Counted in cells, not pixels; MouseMove clamps positions to 0..Width-1 and 0..Height-1.
    ''' </summary>
    Private _range As System.Drawing.Size
    Public Property Range() As System.Drawing.Size
        Get
            Return _range
        End Get
        Set(ByVal Value As System.Drawing.Size)
            _range = Value
        End Set
    End Property

#End Region

#Region " Variables "

    Private startPosition As System.Drawing.Point
    Private dragging As Boolean

#End Region

#Region " Methods "

    'Start dragging from the grabbed cell
    Private Sub control_MouseDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles _dragControl.MouseDown

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            startPosition = New System.Drawing.Point(e.X \ _gridSize, e.Y \ _gridSize)
            dragging = True
        End If
    End Sub

    Private Sub control_MouseMove(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles _dragControl.MouseMove

        If dragging Then
            Dim currentPosition As System.Drawing.Point
            currentPosition = New System.Drawing.Point(e.X \ GridSize, e.Y \ GridSize)
            ' The control moves with the mouse, so after each step the mouse returns to the start
            ' cell and this remains the offset since the last move. For example, with GridSize 10
            ' and the grab at local X 25 (cell 2), moving to X 37 gives relative 1. The control
            ' then shifts one cell, which puts the mouse back at X 27, cell 2.
            Dim relative As System.Drawing.Point = New System.Drawing.Point(currentPosition.X - startPosition.X, currentPosition.Y - startPosition.Y)

            'e.X < 0 when mouse is left or above of control
            If e.X < 0 Then relative.X -= 1
            ' Integer division truncates toward zero, so local X -5 \ 10 gives cell 0. These
            ' decrements put negative coordinates one cell lower.
            If e.Y < 0 Then relative.Y -= 1

            If relative.X <> 0 OrElse relative.Y <> 0 Then
                Dim location As System.Drawing.Point
                location = New System.Drawing.Point(_dragControl.Left \ _gridSize + relative.X, _dragControl.Top \ _gridSize + relative.Y)

                If location.X < 0 Then location.X = 0
                If location.Y < 0 Then location.Y = 0

                If location.X >= _range.Width Then location.X = _range.Width - 1
                If location.Y >= _range.Height Then location.Y = _range.Height - 1

                ' Stops when clamping leaves the control in its current cell, so nothing moves and
                ' no ControlDragged is raised at the edge of Range.
                If location.X = DragPosition.X AndAlso location.Y = DragPosition.Y Then Exit Sub

                _dragControl.Location = New System.Drawing.Point(location.X * _gridSize, location.Y * _gridSize)
                RaiseEvent ControlDragged(Me, New System.EventArgs())
            End If
        End If
    End Sub

    'End dragging
    Private Sub control_MouseUp(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles _dragControl.MouseUp

        dragging = False
    End Sub

#Region " Positions "

    'Position setters
    Public Property DragPosition() As System.Drawing.Point
        Get
            If _dragControl Is Nothing Then
                Return New System.Drawing.Point(0, 0)
            End If
            Return New System.Drawing.Point(_dragControl.Left \ _gridSize, _dragControl.Top \ _gridSize)
        End Get
        Set(ByVal Value As System.Drawing.Point)
            If _dragControl Is Nothing Then Exit Property
            _dragControl.Location = New System.Drawing.Point(Value.X * _gridSize, Value.Y * _gridSize)
        End Set
    End Property


    ''' <summary>
    ''' Returning False keeps the Windows Forms designer from writing DragPosition into generated
    ''' code.
    ''' </summary>
    Public Function ShouldSerializeDragPosition() As Boolean
        Return False
    End Function

#End Region

#End Region

#Region " Events "

    Public Event ControlDragged As EventHandler

#End Region

End Class

End Namespace
