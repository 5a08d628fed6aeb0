' Tracks which level marker the user has chosen to move, via a group of radio buttons, and opens a
' modal map editor on the level's map. The editor saves the map itself when it closes, and this
' form then refreshes its own display.
Namespace DungeonMaster
Public Class frmLevel

    Private _Level As LevelInfo

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Defaults to Start until a radio change event updates it.
    ''' </summary>
    Private MovingItem As MovableItems = MovableItems.Start

    Private Sub DisplayInfo()
    End Sub

    ''' <summary>
    ''' One shared handler serves all the radio buttons. The first checked button in the If chain
    ''' wins, and if none matches, MovingItem keeps its previous value.
    ''' </summary>
    Private Sub MoveRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSubOffset.CheckedChanged, radStart.CheckedChanged, radOffset.CheckedChanged, radCompass.CheckedChanged
        If radStart.Checked Then
            MovingItem = MovableItems.Start
        ElseIf radCompass.Checked Then
            MovingItem = MovableItems.Compass
        ElseIf radOffset.Checked Then
            MovingItem = MovableItems.MapOffset
        ElseIf radSubOffset.Checked Then
            MovingItem = MovableItems.SubMapOffset
        ElseIf radBoss.Checked Then
            MovingItem = MovableItems.Boss
        End If
    End Sub

    Private Sub lblEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim MapForm As New frmMap
        MapForm.Map = _Level.GetLevelMap
        MapForm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after it returns.
        MapForm.Dispose()
        DisplayInfo()
    End Sub

End Class
End Namespace
