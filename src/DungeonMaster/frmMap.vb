' Edits a level map as a set of items, each drawn by a MapDisplay that reports clicks back through
' its Selected event. Map must be assigned exactly once, because assigning it builds every
' display. After each selection, resize, add, remove or position change, UpdateFreeSpace
' recomputes the free-space label and which add buttons are enabled. Closing the form writes the
' map back to the ROM.
Namespace DungeonMaster
Public Class frmMap

    Private _Map As LevelInfo.LevelMap
    ''' <summary>
    ''' Holds one MapDisplay per map item so the displays stay referenced while the form is open.
    ''' </summary>
    Private Displays As New ArrayList
    Private Tiles As Bitmap = frmMain.GetResourceImage("MapTiles")
    ''' <summary>
    ''' Nothing when no item is selected; the buttons that change a single item check for this
    ''' first.
    ''' </summary>
    Private SelectedEntry As MapDisplay

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public ReadOnly Property MapTiles() As Image
        Get
            Return Tiles
        End Get
    End Property

    Public Property Map() As LevelInfo.LevelMap
        Get
            Return _Map
        End Get
        Set(ByVal Value As LevelInfo.LevelMap)
            ' Setting Map a second time would build a duplicate display for each item, so any
            ' later assignment throws.
            If _Map Is Nothing Then
                _Map = Value

                Dim Items() As LevelInfo.LevelMap.MapItem = _Map.GetItems
                ' Walks the items from last to first, so Displays holds them in reverse order of
                ' GetItems.
                For Index As Integer = Items.Length - 1 To 0 Step -1
                    Dim Item As LevelInfo.LevelMap.MapItem = Items(Index)
                    Dim NewDisplay As New MapDisplay(Item, Me)
                    NewDisplay.Menu = cmnItemProps
                    Displays.Add(NewDisplay)
                    AddHandler NewDisplay.Selected, AddressOf SelectedEntryChanged
                Next
                UpdateFreeSpace()
            Else
                Throw New System.InvalidOperationException("frmMap.Map was specified more than once. This value should only be set once.")
            End If
        End Set
    End Property

    Public Sub SelectedEntryChanged(ByVal sender As MapDisplay, ByVal e As EventArgs)
        SelectedEntry = sender
        UpdateFreeSpace()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If Not SelectedEntry Is Nothing Then
            SelectedEntry.AddTile()
            UpdateFreeSpace()
        End If
    End Sub

    Private Sub btnSubtract_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubtract.Click
        If Not SelectedEntry Is Nothing Then
            SelectedEntry.RemoveTile()
            UpdateFreeSpace()
        End If
    End Sub

    Private Sub btnAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        Dim Disp As MapDisplay
        ' The item is created in the map first, so the new display wraps the stored item and its
        ' space is counted in SizeLeft.
        Dim MapItem As LevelInfo.LevelMap.MapItem = _Map.AddItem
        Disp = New MapDisplay(MapItem, Me)
        Disp.Menu = cmnItemProps
        AddHandler Disp.Selected, AddressOf SelectedEntryChanged
        Displays.Add(Disp)
        Disp.Container.Focus()
        UpdateFreeSpace()
    End Sub

    Private Sub btnRemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveItem.Click
        If SelectedEntry Is Nothing Then Return
        ' The item is removed from the map before its display is detached, and the selection is
        ' cleared so UpdateFreeSpace disables btnAdd.
        _Map.RemoveItem(SelectedEntry.MapItem)
        SelectedEntry.Detatch()
        SelectedEntry = Nothing
        UpdateFreeSpace()
    End Sub

    Private Sub UpdateFreeSpace()
        ' X02 prints at least two hex digits, for example a SizeLeft of 10 shows as 0A.
        lblFreeSpace.Text = "Free Space:  " & _Map.SizeLeft.ToString("X02")
        If Not SelectedEntry Is Nothing Then
            If SelectedEntry.MapItem.Vertical Then
                ' A vertical item must stay inside 4 rows: at Y=1 with Length 2 the sum is 3, so
                ' it can grow once more, to a sum of 4. Growing also needs free space unless the
                ' item is compressed.
                btnAdd.Enabled = (_Map.SizeLeft > 0 Or SelectedEntry.MapItem.Compressed) _
                                 AndAlso (SelectedEntry.MapItem.Length + SelectedEntry.MapItem.Y < 4)
            Else
                ' Horizontal items are bounded by 8 columns in the same way, using X instead of Y.
                btnAdd.Enabled = (_Map.SizeLeft > 0 Or SelectedEntry.MapItem.Compressed) _
                                 AndAlso (SelectedEntry.MapItem.Length + SelectedEntry.MapItem.X < 8)
            End If
        Else
            btnAdd.Enabled = False
        End If
        ' A new item is only allowed while SizeLeft is above 3.
        btnAddItem.Enabled = _Map.SizeLeft > 3
    End Sub

    Private Sub frmMap_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs on every close, so all edits are written back with no separate save step.
        _Map.WriteBackToROM()
    End Sub

    Private Sub mnuVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVertical.Click
        ' The context menu's Tag is cast to the MapDisplay the menu acts on.
        CType(cmnItemProps.Tag, MapDisplay).ToggleVertical()
    End Sub

    Private Sub mnuCompressed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCompressed.Click
        CType(cmnItemProps.Tag, MapDisplay).ToggleCompressed()
    End Sub

    ''' <summary>
    ''' Public so that code outside the form can refresh the free-space label and button states
    ''' after an item moves.
    ''' </summary>
    Public Sub OnPositionChanged()
        UpdateFreeSpace()
    End Sub
End Class
End Namespace
