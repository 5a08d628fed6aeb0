/*
 * Lists the stages of the game's screen flow as one enum. Values are implicit and count from zero
 * in declaration order, from Splash at 0 to DeleteConfirm at 50.
 */
namespace IxreNix
{
    public enum GameScreenplayStatus
    {
        Splash,
        Init,
        Start,

        /// <summary>
        /// StartMenu follows Start, so its value is 3. Inserting or moving any member shifts every
        /// later value, which matters wherever these values are stored or compared as numbers.
        /// </summary>
        StartMenu,
        ContinueGame,
        SetName,
        SetColor,
        ClassMenu,
        Class,
        CharacterScreen,
        StartGame,
        LoadScreen,
        LoadGame,
        InitGame,
        TalkNarrator,
        QuestCheckMap,
        QuestCheckCombat,
        Lore,
        TalkNPC,
        MapAction,
        InnArrival,
        InnTransition,
        InnTransitionEnd,
        AmuletCast,
        MapTransition,
        MapTransitionMiddle1,
        MapTransitionMiddle2,
        MapTransitionEnd,
        Map2RoomTransition,
        Room2MapTransition,
        CombatMenu,
        Attack,
        AttackResolve,
        MagicMenu,
        Magic,
        Shop,
        WorldMenu,
        EquipMenu,
        Equip,
        DropItemMenu,
        DropItem,
        UseItemMenu,
        UseItem,
        UseItemCombat,
        PickUpMenu,
        PickUp,
        Save,
        Shop2MapTransition,
        Map2ShopTransition,
        DeleteMenu,
        /// <summary>
        /// DeleteConfirm is the last of 51 members, so its value is 50.
        /// </summary>
        DeleteConfirm
    }
}
