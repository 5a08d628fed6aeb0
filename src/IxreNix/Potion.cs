/*
 * An Item subtype with Points and an Effect, which UsePotion uses as the amount added to HP, MP or
 * MaxHP. The copying constructor takes only the Item fields, leaving Points at 0 and Effect at its
 * default.
 */
namespace IxreNix
{
    public class Potion : Item
    {
        public int Points { get; set; }
        public MagicEffect Effect { get; set; }

        public Potion() : base()
        {
        }
        public Potion(Item i) : base()
        {
            this.board = i.board;
            this.ID = i.ID;
            this.itemType = i.itemType;
            this.Name = i.Name;
            this.Value = i.Value;
            this.Uid = i.Uid;
        }
        public static MagicEffect TranslateEffect(string effect)
        {
            // Matching is exact and case-sensitive; any other text, including null, gives
            // MagicEffect.None.
            switch (effect)
            {
                case "HP": return MagicEffect.HP;
                case "MP": return MagicEffect.MP;
                case "MaxHP": return MagicEffect.MaxHP;
                case "AC": return MagicEffect.AC;
                case "Gold": return MagicEffect.Gold;
                case "Item": return MagicEffect.Item;
                default:
                    return MagicEffect.None;
            }
        }
    }
}
