' Edits one room layout from a Rom as a row of combo indices, drawing each combo as a column of
' seven 16-pixel tiles cut from a tile sheet. Two back buffers hold the rendered layout and a
' 32-combo palette page; both drawing routines paint into them and then invalidate the control
' that shows them. Clicking the palette picks a combo, and clicking a layout column writes that
' combo into the layout and redraws it.
Namespace DungeonMaster
Public Class LayoutEditor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        renderedLayout = New Bitmap(192, 14 * 8, Imaging.PixelFormat.Format24bppRgb)
        ' renderedLayout above is 12 columns by 7 rows of 16-pixel tiles, which is 192 by 112
        ' pixels.
        gRenderedLayout = Graphics.FromImage(renderedLayout)

        comboPaletteImage = New Bitmap(512, 14 * 8, Imaging.PixelFormat.Format24bppRgb)
        gComboPaletteImage = Graphics.FromImage(comboPaletteImage)

        ' The display controls show these buffers directly, so drawing into them and calling
        ' Invalidate is enough to update the screen.
        Me.LayoutDisplay.Image = Me.renderedLayout
        Me.comboPalette.Image = Me.comboPaletteImage

        ' LayoutDisplay_MouseDown has no Handles clause, so this is its only wiring.
        AddHandler LayoutDisplay.MouseDown, AddressOf LayoutDisplay_MouseDown
    End Sub

    Private renderedLayout As Bitmap
    Private gRenderedLayout As Graphics

    Private _tileSourceImage As Bitmap
    Private _rom As Rom
    ''' <summary>
    ''' -1 means no layout is chosen, and RenderLayout draws nothing until it changes.
    ''' </summary>
    Private _layoutIndex As Integer = -1
    Private _selectedCombo As Integer = 0


    Private Sub RenderLayout()
        If _layoutIndex = -1 Then Exit Sub
        If _rom Is Nothing Then Exit Sub
        If _tileSourceImage Is Nothing Then Exit Sub
        Dim layout As Rom.RoomLayout = _rom(_layoutIndex)

        ' The loops change only X and Y of destination and only X of source, so every tile is read
        ' from the 16-pixel band at Y 32 of the tile sheet.
        Dim destination As Rectangle = New Rectangle(0, 32, 16, 16)
        Dim source As Rectangle = destination
        Dim combo() As Byte


        For column As Integer = 0 To 11
            combo = _rom.Combo(layout(column))
            destination.X = column * 16
            For row As Integer = 0 To 6
                destination.Y = row * 16
                ' Tile byte n is read from pixel column n * 16; for example, byte 5 reads X 80 to
                ' 95.
                source.X = combo(row) * 16
                gRenderedLayout.DrawImage(_tileSourceImage, _
                    destination, source, GraphicsUnit.Pixel)
            Next
        Next

        Me.LayoutDisplay.Invalidate()
    End Sub

    Private comboPaletteImage As Bitmap
    Private gComboPaletteImage As Graphics
    Private firstCombo As Integer = 0

    ''' <summary>
    ''' Draws the current palette page, combos firstCombo to firstCombo + 31, one per 16-pixel
    ''' column, tile by tile as in RenderLayout.
    ''' </summary>
    Private Sub DrawCombos()
        If _rom Is Nothing Then Exit Sub
        If _tileSourceImage Is Nothing Then Exit Sub
        Dim destination As Rectangle = New Rectangle(0, 32, 16, 16)
        Dim source As Rectangle = destination
        Dim combo() As Byte

        For cmb As Integer = 0 To 31
            combo = _rom.Combo(firstCombo + cmb)
            destination.X = cmb * 16
            For row As Integer = 0 To 6
                destination.Y = row * 16
                source.X = combo(row) * 16
                gComboPaletteImage.DrawImage(_tileSourceImage, _
                    destination, source, GraphicsUnit.Pixel)

            Next
        Next

        Me.comboPalette.Invalidate()
    End Sub

    ''' <summary>
    ''' Each of the three setters redraws both views, and both routines return early until their
    ''' inputs exist, so the properties can be set in any order.
    ''' </summary>
    Public Property TileSourceImage() As Bitmap
        Get
            Return _tileSourceImage
        End Get
        Set(ByVal Value As Bitmap)
            _tileSourceImage = Value
            Me.RenderLayout()
            Me.DrawCombos()
        End Set
    End Property

    Public Property ROM() As Rom
        Get
            Return _rom
        End Get
        Set(ByVal Value As Rom)
            _rom = Value
            Me.RenderLayout()
            Me.DrawCombos()
        End Set
    End Property

    Public Property LayoutIndex() As Integer
        Get
            Return _layoutIndex
        End Get
        Set(ByVal Value As Integer)
            _layoutIndex = Value
            Me.RenderLayout()
            Me.DrawCombos()
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        firstCombo += 32
        ' Pages step by 32 and stop at 0 and 48: the image's five combo tables of 16 hold combos
        ' 0 to 79, so the last page ends at combo 79.
        If firstCombo > 5 * 16 - 32 Then firstCombo = 5 * 16 - 32
        Me.DrawCombos()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        firstCombo -= 32
        If firstCombo < 0 Then firstCombo = 0
        Me.DrawCombos()
    End Sub


    Private Sub LayoutDisplay_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The clicked 16-pixel column of the layout takes the combo picked from the palette.
        Dim layout As Rom.RoomLayout = _rom(_layoutIndex)
        layout(e.X \ 16) = CByte(_selectedCombo)
        Me.RenderLayout()
    End Sub

    Private Sub comboPalette_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles comboPalette.MouseDown
        ' Maps the click to a combo on the current page; X 50 on the page starting at 32 gives 3 +
        ' 32 = 35. Nothing is redrawn.
        _selectedCombo = (e.X \ 16) + firstCombo
    End Sub

End Class
End Namespace
