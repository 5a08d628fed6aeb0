' Holds the five bitmaps that make up one level's look: borders, vertical and horizontal doors,
' tiles and stairs. The constructor is private, so the only instances are the nine built in the
' shared array from the LevelImages resources, one per level, and GetGraphics hands them out by
' index. All callers share those same objects, and the bitmaps are reachable only through
' read-only properties.
Namespace DungeonMaster
Public Class LevelGraphics
    ''' <summary>
    ''' Private so that no set beyond the shared array can be built; the arguments are stored as
    ''' given, with no check for Nothing.
    ''' </summary>
    Private Sub New(ByVal borders As Bitmap, _
                    ByVal doorsV As Bitmap, _
                    ByVal doorsH As Bitmap, _
                    ByVal tiles As Bitmap, _
                    ByVal stairs As Bitmap)
        _Borders = borders
        _DoorsV = doorsV
        _DoorsH = doorsH
        _Tiles = tiles
        _Stairs = stairs
    End Sub

    ''' <summary>
    ''' These fields are set only in the constructor and never reassigned, so each instance keeps
    ''' the same bitmaps for its lifetime.
    ''' </summary>
    Private _Borders As Bitmap
    Private _DoorsV As Bitmap
    Private _DoorsH As Bitmap
    Private _Stairs As Bitmap
    Private _Tiles As Bitmap

    ReadOnly Property Borders() As Bitmap
        Get
            Return _Borders
        End Get
    End Property

    ReadOnly Property DoorsV() As Bitmap
        Get
            Return _DoorsV
        End Get
    End Property

    ReadOnly Property DoorsH() As Bitmap
        Get
            Return _DoorsH
        End Get
    End Property

    ReadOnly Property Stairs() As Bitmap
        Get
            Return _Stairs
        End Get
    End Property

    ReadOnly Property Tiles() As Bitmap
        Get
            Return _Tiles
        End Get
    End Property

    ''' <summary>
    ''' Built once when the class is first used. Entry i holds the images whose resource names start
    ''' with i + 1, so index 0 is the _1_ set and index 8 is the _9_ set.
    ''' </summary>
    Private Shared levels() As LevelGraphics = _
    {New LevelGraphics(My.LevelGraphics.LevelImages._1_Border, _
                   My.LevelGraphics.LevelImages._1_DoorsV, _
                   My.LevelGraphics.LevelImages._1_DoorsH, _
                   My.LevelGraphics.LevelImages._1_Tiles, _
                   My.LevelGraphics.LevelImages._1_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._2_Border, _
                   My.LevelGraphics.LevelImages._2_DoorsV, _
                   My.LevelGraphics.LevelImages._2_DoorsH, _
                   My.LevelGraphics.LevelImages._2_Tiles, _
                   My.LevelGraphics.LevelImages._2_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._3_Border, _
                   My.LevelGraphics.LevelImages._3_DoorsV, _
                   My.LevelGraphics.LevelImages._3_DoorsH, _
                   My.LevelGraphics.LevelImages._3_Tiles, _
                   My.LevelGraphics.LevelImages._3_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._4_Border, _
                   My.LevelGraphics.LevelImages._4_DoorsV, _
                   My.LevelGraphics.LevelImages._4_DoorsH, _
                   My.LevelGraphics.LevelImages._4_Tiles, _
                   My.LevelGraphics.LevelImages._4_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._5_Border, _
                   My.LevelGraphics.LevelImages._5_DoorsV, _
                   My.LevelGraphics.LevelImages._5_DoorsH, _
                   My.LevelGraphics.LevelImages._5_Tiles, _
                   My.LevelGraphics.LevelImages._5_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._6_Border, _
                   My.LevelGraphics.LevelImages._6_DoorsV, _
                   My.LevelGraphics.LevelImages._6_DoorsH, _
                   My.LevelGraphics.LevelImages._6_Tiles, _
                   My.LevelGraphics.LevelImages._6_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._7_Border, _
                   My.LevelGraphics.LevelImages._7_DoorsV, _
                   My.LevelGraphics.LevelImages._7_DoorsH, _
                   My.LevelGraphics.LevelImages._7_Tiles, _
                   My.LevelGraphics.LevelImages._7_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._8_Border, _
                   My.LevelGraphics.LevelImages._8_DoorsV, _
                   My.LevelGraphics.LevelImages._8_DoorsH, _
                   My.LevelGraphics.LevelImages._8_Tiles, _
                   My.LevelGraphics.LevelImages._8_Stairway), _
     New LevelGraphics(My.LevelGraphics.LevelImages._9_Border, _
                   My.LevelGraphics.LevelImages._9_DoorsV, _
                   My.LevelGraphics.LevelImages._9_DoorsH, _
                   My.LevelGraphics.LevelImages._9_Tiles, _
                   My.LevelGraphics.LevelImages._9_Stairway)}


    ''' <summary>
    ''' Level is a zero-based index into the nine entries, so valid values are 0 to 8, and anything
    ''' else throws IndexOutOfRangeException. Every call for the same level returns the same
    ''' instance, so drawing on or disposing one of its bitmaps changes it for all callers.
    ''' </summary>
    Shared Function GetGraphics(ByVal Level As Integer) As LevelGraphics
        Return levels(Level)
    End Function
End Class
End Namespace
