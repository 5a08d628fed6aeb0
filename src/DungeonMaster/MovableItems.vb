' Lists five positioned kinds: start, compass, two map offsets and boss.
Option Explicit On
Option Strict On
Namespace DungeonMaster
Enum MovableItems
    Start
    Compass
    SubMapOffset
    MapOffset
    Boss
End Enum
End Namespace
