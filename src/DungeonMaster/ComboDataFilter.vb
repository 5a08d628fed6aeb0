' Byte masks: low four bits tile, bits four to six count, top bit NewCombo.
Namespace DungeonMaster
Friend Enum ComboDataFilter As Byte
    Tile = 15
    Count = 112
    Count_Mult = 16
    NewCombo = 128
End Enum
End Namespace
