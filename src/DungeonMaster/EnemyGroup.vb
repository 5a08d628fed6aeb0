' Names six enemy and boss groups, followed by an UNKNOWN value.
Namespace DungeonMaster
Public Enum EnemyGroup
    EnemiesA
    EnemiesB
    EnemiesC
    BossesA
    BossesB
    BossesC
    UNKNOWN
End Enum
End Namespace
