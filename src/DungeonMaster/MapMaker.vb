' Renders a rectangular block of map screens from a Rom into one 24-bit bitmap, each screen
' occupying a 256x176 cell. Render walks the region and hands each screen's data to DrawScreen,
' which paints the cell's border, then the tile layout, then the doors, so later layers cover
' earlier ones. Rom, Images and MapIndex must be set before Render is called. MapImage exposes the
' bitmap drawn into.
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace DungeonMaster
Public Class MapMaker
    Public Shared ReadOnly ScreenSize As New Size(256, 176)

    Dim output As Bitmap
    Dim gOutput As Graphics
    Dim mapRegion As Rectangle

    Dim emptyRoomSource As Bitmap = My.Resources.EmptyRoom
    Dim tileSource As Bitmap = My.Resources.Tiles
    Dim VerticalDoorSource As Bitmap = My.Resources.DoorsV
    Dim HorizontalDoorSource As Bitmap = My.Resources.DoorsH

    Public Property Rom As Rom
    Public Property Images As LevelGraphics
    Public Property MapIndex As Integer

    Public Sub New(ByVal mapRegion As Rectangle)
        Me.mapRegion = mapRegion
        ' The bitmap holds one 256x176 cell per screen, so a 3x2 region gives a 768x352 image.
        Me.output = New Bitmap(mapRegion.Width * ScreenSize.Width, mapRegion.Height * ScreenSize.Height, PixelFormat.Format24bppRgb)
        Me.gOutput = Graphics.FromImage(output)
    End Sub

    Public Sub Render()
        For screenX As Integer = 0 To mapRegion.Width - 1
            For screenY As Integer = 0 To mapRegion.Height - 1
                ' Screens are looked up in rows of 16, so region origin (2,1) with screenX=1 and
                ' screenY=0 reads index 3 + 1*16 = 19.
                Dim screenData As Rom.Scrn = Me.Rom.Screen(Me.MapIndex, (mapRegion.X + screenX) + ((mapRegion.Y + screenY) * 16))

                Me.DrawScreen(screenData, screenX, screenY)
            Next
        Next
    End Sub

    Public Sub DrawScreen(ByVal screenData As Rom.Scrn, ByVal screenX As Integer, ByVal screenY As Integer)
        Me.DrawBorder(screenX, screenY)

        ' The layout is drawn inset by 32 pixels inside the cell, leaving room for the door
        ' graphics.
        screenData.Layout.DrawLayout(Me.gOutput, screenData.Palette, Me._Images.Tiles, New Point((screenX * ScreenSize.Width) + 32, (screenY * ScreenSize.Height) + 32))

        Me.DrawDoors(screenData, screenX, screenY)
    End Sub

    Public Sub DrawDoors(ByVal screenData As Rom.Scrn, ByVal screenX As Integer, ByVal screenY As Integer)
        Dim region As Rectangle

        Dim hRoomOffset As Integer = screenX * ScreenSize.Width
        Dim vRoomOffset As Integer = screenY * ScreenSize.Height

        ' Topmost door
        Dim verticalDoorRegion As New Rectangle(0, 0, 48, 32)
        region = New Rectangle(hRoomOffset + 104, vRoomOffset + 0, 48, 32)
        ' The door value picks a 48-pixel column of the strip, so TopDoor=2 reads from X=96.
        verticalDoorRegion.X = verticalDoorRegion.Width * screenData.TopDoor
        Me.gOutput.DrawImage(Me._Images.DoorsV, region, verticalDoorRegion, GraphicsUnit.Pixel)

        ' Bottom door
        region = New Rectangle(hRoomOffset + 104, vRoomOffset + 144, 48, 32)
        verticalDoorRegion.X = verticalDoorRegion.Width * screenData.BottomDoor
        ' Bottom doors come from the strip's second row, top doors from the first.
        verticalDoorRegion.Y = verticalDoorRegion.Height
        Me.gOutput.DrawImage(Me._Images.DoorsV, region, verticalDoorRegion, GraphicsUnit.Pixel)

        ' Left and right doors
        Dim horizontalDoorRegion As New Rectangle(0, 0, 32, 48)
        ' Right doors sit flush with the right edge (224+32=256) and use row 0 of the horizontal
        ' strip.
        region = New Rectangle(hRoomOffset + 224, vRoomOffset + 64, 32, 48)
        horizontalDoorRegion.X = horizontalDoorRegion.Width * screenData.RightDoor
        Me.gOutput.DrawImage(Me._Images.DoorsH, region, horizontalDoorRegion, GraphicsUnit.Pixel)
        region = New Rectangle(hRoomOffset + 0, vRoomOffset + 64, 32, 48)
        horizontalDoorRegion.X = horizontalDoorRegion.Width * screenData.LeftDoor
        horizontalDoorRegion.Y = horizontalDoorRegion.Height
        Me.gOutput.DrawImage(Me._Images.DoorsH, region, horizontalDoorRegion, GraphicsUnit.Pixel)
    End Sub

    Public Sub DrawBorder(ByVal screenX As Integer, ByVal screenY As Integer)
        ' Only the top-left 256x176 area of the border image is copied into the cell.
        Me.gOutput.DrawImage(Me._Images.Borders, New Rectangle(screenX * ScreenSize.Width, screenY * ScreenSize.Height, ScreenSize.Width, ScreenSize.Height), New Rectangle(0, 0, ScreenSize.Width, ScreenSize.Height), GraphicsUnit.Pixel)
    End Sub

    Public ReadOnly Property MapImage() As Bitmap
        Get
            Return Me.output
        End Get
    End Property

End Class
End Namespace
