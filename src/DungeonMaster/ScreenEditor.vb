' Tells apart two editing screens: the room editor and the stair editor.
Option Explicit On
Option Strict On
Namespace DungeonMaster
Enum ScreenEditor
    RoomEditor
    StairEditor
End Enum
End Namespace
