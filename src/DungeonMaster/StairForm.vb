' Edits one Rom.StairDescriptor on a map image. Assigning Data moves the exit marker, the two
' stair pictures and the item highlight to match the descriptor. The mouse, radio and toggle
' handlers then write each change back into the held descriptor, which the Data getter returns.
' Each drag is tracked by fields that MouseDown sets and MouseUp clears, and positions snap to a
' 16-pixel grid for the exit, an 8-pixel grid for the stairs and 20-pixel cells for items.
Imports System.Drawing

Namespace DungeonMaster
Public Class StairForm

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Mono leaves the owner disabled after a modal form that is only hidden; a result ends it.
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub
    ''' <summary>
    ''' The descriptor every handler edits; the caller reads the result back through Data.
    ''' </summary>
    Private _data As Rom.StairDescriptor
    Public Property Data() As Rom.StairDescriptor
        Get
            Return _data
        End Get
        Set(ByVal value As Rom.StairDescriptor)
            _data = value
            ' The title is refreshed only here, so later drags do not change it until Data is
            ' assigned again.
            Me.Text = _data.GetBinaryData

            ' Exit cell (2,5) is drawn at pixel (44,44), and each further cell adds 16, so ExitX 5
            ' gives X = 44 + 3*16 = 92.
            ExitPosition.Location = New Point(44 + (value.ExitX - 2) * 16, 44 + (value.ExitY - 5) * 16)
            ' Entrances are stored in 8-pixel cells, so an X of 3 puts the picture at pixel 24.
            picStairs0.Location = New Point(8 * value.Enterance1.X, 8 * value.Enterance1.Y)
            picStairs1.Location = New Point(8 * value.Enterance2.X, 8 * value.Enterance2.Y)

            If value.IsItemRoom Then
                ItemButton.Checked = True
            Else
                PassageButton.Checked = True
            End If
            tglItemPos.State = value.ItemLocation

            ' Items are laid out eight to a row in 20-pixel cells: item 10 is column 2, row 1, so
            ' the highlight goes to (40,20).
            ItemSelection.Location = New Point((CInt(value.Item) Mod 8) * 20, (CInt(value.Item) \ 8) * 20)
        End Set
    End Property
    ''' <summary>
    ''' The map image that the markers are positioned over.
    ''' </summary>
    Public Property Map() As Image
        Get
            Return pnlMap.BackgroundImage
        End Get
        Set(ByVal value As Image)
            pnlMap.BackgroundImage = value
        End Set
    End Property

#Region " Exit Position "
    Private exitDragX As Integer
    Private exitDragY As Integer
    Private exitDragging As Boolean
    Private Sub ExitPosition_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExitPosition.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            exitDragX = e.X \ 16
            exitDragY = e.Y \ 16
            exitDragging = True
        End If
    End Sub
    Private Sub ExitPosition_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExitPosition.MouseMove
        If exitDragging Then
            Dim deltaX As Integer = (e.X - exitDragX) \ 16
            Dim deltaY As Integer = (e.Y - exitDragY) \ 16
            ' Integer division truncates toward zero, so a pointer just left of or above the
            ' control would give 0; subtracting 1 moves it back one step.
            If e.X < 0 Then deltaX -= 1
            If e.Y < 0 Then deltaY -= 1
            If deltaX <> 0 OrElse deltaY <> 0 Then
                Dim loc As System.Drawing.Point = ExitPosition.Location
                loc.X += deltaX * 16
                loc.Y += deltaY * 16
                ' The exit marker stays on grid positions 44 + 16k, so these checks hold X to
                ' 44..236 and Y to 44..156.
                If loc.X < 44 Then loc.X = 44
                If loc.Y < 44 Then loc.Y = 44
                If loc.X > 220 Then loc.X = 236
                If loc.Y > 140 Then loc.Y = 156
                ExitPosition.Location = loc
                ' This is the inverse of the mapping in the Data setter: X 236 gives (236-44)/16 +
                ' 2 = 14 and Y 156 gives 12, so the exit ranges over 2..14 by 5..12.
                Dim x As Integer = (loc.X - 44) \ 16 + 2
                Dim y As Integer = (loc.Y - 44) \ 16 + 5
                _data.ExitX = x
                _data.ExitY = y
            End If
        End If
    End Sub

    Private Sub ExitPosition_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ExitPosition.MouseUp

        exitDragging = False
    End Sub

#End Region

#Region " Item Selection "

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        Dim x As Integer = e.X \ 20
        Dim y As Integer = e.Y \ 20
        If x < 0 Then x = 0
        If y < 0 Then y = 0
        If x > 15 Then x = 7
        If y > 3 Then y = 3
        ' A click at (45,25) gives cell (2,1), so the item is 2 + 1*8 = 10.
        Dim item As Integer = x + y * 8
        ItemSelection.Location = New Point(x * 20, y * 20)
        _data.Item = CType(item, Rom.GameItem)
    End Sub

#End Region

#Region " Item Button "
    Private Sub ItemButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ItemButton.CheckedChanged
        _data.IsItemRoom = ItemButton.Checked
        ' An item room uses only one entrance, so the second stair picture is hidden and cannot be
        ' dragged.
        picStairs1.Visible = Not _data.IsItemRoom
    End Sub

#End Region

#Region " Passage Button "
    Private Sub PassageButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PassageButton.CheckedChanged

    End Sub
#End Region

#Region " Stair Entrances "
    ''' <summary>
    ''' Not Nothing while a stair picture is being dragged; it records which of the two pictures it
    ''' is.
    ''' </summary>
    Private stairDragControl As Control
    Private stairDragX As Integer
    Private stairDragY As Integer

    Private Sub picStairs_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles picStairs0.MouseDown, _
        picStairs1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            stairDragControl = CType(sender, Control)
            stairDragX = e.X \ 8
            stairDragY = e.Y \ 8
        End If
    End Sub

    Private Sub picStairs_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles picStairs0.MouseMove, _
        picStairs1.MouseMove
        If stairDragControl IsNot Nothing Then
            ' The change is counted in whole 8-pixel cells between the current pointer cell and
            ' the cell where the picture was grabbed.
            Dim deltaX As Integer = (e.X \ 8) - stairDragX
            Dim deltaY As Integer = (e.Y \ 8) - stairDragY
            If e.X < 0 Then deltaX -= 1
            If e.Y < 0 Then deltaY -= 1
            Dim loc As System.Drawing.Point = stairDragControl.Location
            loc.X += deltaX * 8
            loc.Y += deltaY * 8
            ' The clamp keeps the picture within pixels 0..120 by 0..56, which is cells 0..15 by
            ' 0..7.
            If loc.X < 0 Then loc.X = 0
            If loc.Y < 0 Then loc.Y = 0
            If loc.X > 120 Then loc.X = 120
            If loc.Y > 56 Then loc.Y = 56
            stairDragControl.Location = loc
            Dim p As PointB
            If stairDragControl Is picStairs0 Then
                p = _data.Enterance1
            Else
                p = _data.Enterance2
            End If
            ' The stored cell comes from the snapped and clamped picture position, not from the
            ' raw pointer.
            p.X = stairDragControl.Left \ 8
            p.Y = stairDragControl.Top \ 8

            ' Only picStairs0 can be dragged in an item room, so the second entrance is kept equal
            ' to the first.
            If _data.IsItemRoom Then
                ' Enterance2 returns a view of the descriptor's byte, so setting a copy writes it.
                Dim enterance2 As PointB = _data.Enterance2
                With enterance2
                    .X = p.X
                    .Y = p.Y
                End With
            End If
        End If
    End Sub

    Private Sub picStairs_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles picStairs0.MouseUp, _
        picStairs1.MouseUp
        stairDragControl = Nothing

    End Sub
#End Region

    Private Sub tglItemPos_ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) _
   Handles tglItemPos.ValueChanged
        ' The toggle state is copied straight into the descriptor's item location.
        _data.ItemLocation = tglItemPos.State
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Reassigning Data after clearing runs the setter, which moves every control to the
        ' cleared values.
        _data.ClearData()
        Me.Data = _data
    End Sub
End Class
End Namespace
