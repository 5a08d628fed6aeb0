/*
 * Runs the player's combat turns against the enemy or boss in the board cell in front, using
 * static state that Init must set first. Attacks and damage spells pick that target, apply damage,
 * then either award XP and remove a killed target or let it strike back. Item use instead lets
 * every listed enemy roll an attack. The isBoss flag carries over from target selection to death
 * handling.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace IxreNix
{
    public static class Combat
    {
        public static GameCore gc;
        static Player p;
        static bool isBoss;

        public static void Init(GameCore gameCore)
        {
            gc = gameCore;
            p = gc.player;
        }

        public static void Attack()
        {
            Attack(SelectHostile());
            p.board.MoveToGrid();
        }

        static Enemy SelectHostile()
        {
            Enemy hostile = new Enemy();
            // Falls back to a fresh Enemy when nothing hostile is in front; Item2 of the front
            // tuple indexes gc.bosses or gc.enemies depending on Item1.
            isBoss = false;
            if (p.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Boss || p.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Enemy)
            {
                isBoss = p.board.Surroundings[(int)MDirection.Front].Item1 == BoardElementType.Boss;
                if (isBoss)
                    hostile = gc.bosses[p.board.Surroundings[(int)MDirection.Front].Item2];
                else
                    hostile = gc.enemies[p.board.Surroundings[(int)MDirection.Front].Item2];
            }
            return hostile;
        }

        static void Attack(Enemy hostile)
        {
            PlayerAttack(hostile);
            if (IsDead(hostile))
            {
                ResolveHostileDeath(hostile);
            }
            else
            {
                HostileAttack(hostile);
            }
        }

        static void PlayerAttack(Enemy hostile)
        {
            // Hit when d20 + Attack + Level strictly exceeds the target's Defense; e.g. Attack 3
            // and Level 2 against Defense 15 need a roll of 11 or more.
            bool hit = Dice.d20() + p.Attack + p.Level > hostile.Defense;
            int damageInflicted = 0;

            if (hit)
            {
                // With no right-hand weapon the damage string is "1", which ResolveDice returns as
                // a flat 1.
                damageInflicted = Dice.ResolveDice(p.equip.RightHand == null ? "1" : p.equip.RightHand.Damage);
                hostile.InflictedDamage(damageInflicted);
                gc.playHit = true;
            }
            else
            {
                gc.playBump = true;
            }
        }

        static void ResolveHostileDeath(Enemy hostile)
        {
            hostile.Alive = false;
            // XP is MaxHP * 10 less 20 per level above 1, never below zero; e.g. MaxHP 12 at Level
            // 3 gives 120 - 40 = 80, doubled to 160 with the BlueRing.
            int XP = Math.Max(0, hostile.MaxHP * 10 - (p.Level - 1) * 20);
            XP = p.items.Exists(l => l.ID == (int)eItem.BlueRing) ? XP * 2 : XP;
            p.XP += XP;
            if (XP > 0) gc.RaiseEventScoreLabel(eScoreType.XP, XP);
            // Relies on isBoss as set by the SelectHostile call that chose this target.
            if (isBoss)
            {
                gc.bosses.Remove((Boss)hostile);
            }
            else
            {
                gc.enemies.Remove(hostile);
            }
            if (gc.enemies.Count <= 0 && gc.itemSpot != null)
                gc.DropEnemy(hostile.board.worldMapPosition);
            // The surroundings are reset to a single Player entry with index -1, so the killed
            // target is no longer listed in any direction.
            p.board.Surroundings.Clear();
            p.board.Surroundings.Add(new Tuple<BoardElementType, int>(BoardElementType.Player, -1));
        }

        static void HostileAttack(Enemy h)
        {
            if (!p.Alive) return;
            int damageInflicted = 0;
            // Enemy hits when d20 + enemy Attack exceeds player Defense + player Level, so a
            // higher Defense is hit less often.
            if (Dice.d20() + h.Attack > p.Defense + p.Level)
            {
                damageInflicted = Dice.ResolveDice(h.Damage);
                p.InflictedDamage(damageInflicted);
                gc.RaiseEventScoreLabel(eScoreType.Damage, damageInflicted);
            }
        }

        public static void UseItemCombat(int index)
        {
            p.UseItem(index);
            EnemiesAttack();
        }

        public static void Magic(int index)
        {
            // The index counts only spells the player can afford, checked before the cost is paid;
            // e.g. costs 5, 20, 8 with MP 10 make index 1 the cost-8 spell, which IndexOf maps
            // back to position 2 in p.magics.
            MagicMetadata magic = p.magics.Where(m => m.Cost <= p.MP).ToList()[index];
            p.MP -= magic.Cost;
            switch (magic.Effect)
            {
                case Effect.Damage:
                    DamageMagic(p.magics.IndexOf(magic));
                    break;
                case Effect.Heal:
                    HealMagic(p.magics.IndexOf(magic));
                    break;
            }
        }

        static void HealMagic(int index)
        {
            string d = p.magics[index].Value;
            p.HP += Dice.ResolveDice(d);
        }

        static void DamageMagic(int index)
        {
            Enemy hostile = SelectHostile();
            string d = p.magics[index].Value;
            hostile.InflictedDamage(Dice.ResolveDice(d));
            if (IsDead(hostile))
            {
                ResolveHostileDeath(hostile);
            }
            else
            {
                HostileAttack(hostile);
            }
        }

        public static void EnemiesAttack()
        {
            foreach (var e in gc.enemies)
            {
                // Every enemy in gc.enemies with HP left rolls once, wherever it stands, hitting
                // on a d20 strictly above Defense; bosses are not in this list.
                if (e.HP > 0 && Dice.d20() > p.Defense && p.Alive)
                {
                    p.InflictedDamage(Dice.ResolveDice(e.Damage));
                }
            }
        }

        static bool IsDead(Character c)
        {
            if (c.HP <= 0) return true;
            else return false;
        }
    }
}
