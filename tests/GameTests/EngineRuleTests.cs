/*
 * Checks the engine's rules against the game's own content files and against small hand-made
 * cases. Most tests first call Engine.NewGameCore, which points GameCore.Assets at the Assets
 * folder and fills the static GameContent tables. Any test that adds entries to those shared
 * tables removes them again, because later tests see the same tables. Tests that need other files
 * write them to a fresh temporary folder and point an AssetManager there.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Android.Content.Res;
using IxreNix;
using Xunit;

namespace GameTests
{
    public class EngineRuleTests
    {
        [Theory]
        [InlineData("0", 0, 0)]
        [InlineData("1", 1, 1)]
        [InlineData("2d6+3", 5, 15)]
        [InlineData("1d4;2d6+1", 4, 17)]
        [InlineData("d8", 1, 8)]
        [InlineData("1d3", 0, 0)]
        public void DiceRollWithinTheirRange(string dice, int min, int max)
        {
            // Each case is rolled 500 times. "1d4;2d6+1" sums 1..4 and 3..13, so every roll must
            // lie in 4..17, and a bare "d8" counts as one die, giving 1..8.
            List<int> rolls = Enumerable.Range(0, 500).Select(i => Dice.ResolveDice(dice)).ToList();

            Assert.All(rolls, roll => Assert.InRange(roll, min, max));
            // A dice string with a real spread must show at least two values in 500 rolls, and a
            // fixed one such as "0" or "1" only one.
            Assert.Equal(min < max, rolls.Distinct().Count() > 1);
        }

        [Fact]
        public void DiceThatAreNotDiceThrow()
        {
            Assert.Throws<FormatException>(() => Dice.ResolveDice("two"));
        }

        [Fact]
        public void ContentLinesAreParsedByTheirFields()
        {
            // Loads the real content first, so classes[0] exists for the LEVEL lines to join.
            Engine.NewGameCore();
            try
            {
                // The ENEMY fields are id, quoted name with its space kept, then type, level,
                // defense, attack and move, in the order the assertion below reads them back.
                GameContent.LoadContentENEMY("99 \"Cave Bat\" 1 2 3 4 1");
                // Both LEVEL lines use id 9 for class 0. The second one, with XP 950 and a name,
                // must replace the first, because Single below fails on a duplicate.
                GameContent.LoadContentLEVEL("9 0 2d6 1d4 900");
                GameContent.LoadContentLEVEL("9 0 2d6 1d4 950 \"Old Guard\"");

                EnemyMetadata bat = GameContent.dEnemiesMetadata[99];
                Assert.Equal(("Cave Bat", 1, 2, 3, 4, 1), (bat.Name, bat.EnemyTypeID, bat.Level, bat.Defense, bat.Attack, bat.Move));
                LevelMetadata level = GameContent.classes[0].levels.Single(l => l.LevelMetadataID == 9);
                Assert.Equal(("2d6", 950, "Old Guard"), (level.MaxHP, level.NextLevelXP, level.Name));
            }
            finally
            {
                // The static tables outlive the test, so the added enemy and level are removed
                // even when an assertion fails.
                GameContent.enemiesMetadata.RemoveAll(e => e.EnemyMetadataID == 99);
                GameContent.classes[0].levels.RemoveAll(l => l.LevelMetadataID == 9);
            }
        }

        [Fact]
        public void ContentLinesThatBreakTheFormatThrow()
        {
            GameCore gameCore = Engine.NewGameCore();
            string root = Path.Combine(Path.GetTempPath(), "GameTests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(root, "Content"));
            File.WriteAllText(Path.Combine(root, "Content", "BROKEN.txt"), "# a keyword needs its fields\nQUEST\n");
            // Only this GameCore's own assets read from the temporary folder, and GameCore.Assets
            // is left as it was.
            gameCore.assets = new AssetManager(root);

            // A QUEST line with none of its fields must make the load throw.
            Assert.Throws<ArgumentOutOfRangeException>(() => GameContent.LoadContentFile(gameCore, "BROKEN.txt"));
            // A name whose closing quote is missing must also make the parse throw.
            Assert.Throws<IndexOutOfRangeException>(() => GameContent.LoadContentENEMY("98 \"Cave Bat 1 2 3 4 1"));
            // Removes any entry 98 that the failed line may have left behind.
            GameContent.enemiesMetadata.RemoveAll(e => e.EnemyMetadataID == 98);
        }

        [Fact]
        public void CompactMapsAreTranslatedWithTheirRoomsShopsAndLocks()
        {
            Engine.NewGameCore();
            BoardMap map = new BoardMap();
            map.LoadMapFile("MAP1.txt");

            Assert.Equal(1, map.CurrentMap);
            // Each compact cell stands for 4 by 4 tiles, so 10 compact rows would give a map 40
            // tiles high.
            Assert.Equal(map.compactTiles.Count * 4, map.mapHeight);
            Assert.Equal(map.compactTiles[0].Count * 4, map.mapWidth);
            Assert.NotEmpty(map.enemies);
            Assert.NotEmpty(map.locks);
            for (int i = 0; i < map.compactTiles.Count; i++)
                for (int j = 0; j < map.compactTiles[i].Count; j++)
                {
                    int code = map.compactTiles[i][j];
                    // A room code must lead to -2 and a shop code to -3 from a tile inside its
                    // cell: cell row 2, column 3 is checked at tile (13, 10). Other codes are not
                    // checked.
                    int expected = map.roomTiles.Contains(code) ? -2 : map.shopTiles.Contains(code) ? -3 : 0;
                    if (expected != 0)
                        Assert.Equal(expected, map.TransitionTo(new Pair<int, int>(j * 4 + 1, i * 4 + 2)));
                }
            Assert.Contains(map.transitions, t => t.map == -2);
            Assert.Contains(map.transitions, t => t.map == -3);
            // The origin given for map 1 lies on a tile that leads back to map 1.
            Assert.Equal(1, map.TransitionTo(map.GetOrigin(1)));

            // A name that differs from MAP1.txt only in letter case is rejected with a
            // FormatException.
            Assert.Throws<FormatException>(() => map.LoadMapFile("Map1.txt"));
        }

        [Fact]
        public void RandomMapsGetAnEntryAndAnExitAndComeBackTheSame()
        {
            Engine.NewGameCore();
            string root = Path.Combine(Path.GetTempPath(), "GameTests-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(root, "Content", "maps"));
            // Two transitions, one BLOCK line and a RANDOM body asking for 20 columns by 30 rows.
            File.WriteAllText(Path.Combine(root, "Content", "maps", "MAP90.txt"),
                "TRANSITION\n1 1 1\n1 1 3\nBLOCK\n1 9\nMAP\nRANDOM 20 30\n");
            AssetManager assets = GameCore.Assets;
            // The static GameCore.Assets is swapped for the temporary folder and put back in
            // finally, because later tests load through it.
            GameCore.Assets = new AssetManager(root);
            try
            {
                BoardMap map = new BoardMap();
                map.LoadMapFile("MAP90.txt");
                List<List<int>> first = map.tiles.Select(r => r.ToList()).ToList();

                Assert.Equal((20, 30), (map.mapWidth, map.mapHeight));
                // The generator must put tile 13 under the first transition and 14 under the
                // second.
                Assert.Equal(13, map.tiles[map.transitions[0].location.Y][map.transitions[0].location.X]);
                Assert.Equal(14, map.tiles[map.transitions[1].location.Y][map.transitions[1].location.X]);

                // Loading the same file again must give the same tiles, so the random layout is
                // repeatable.
                map.LoadMapFile("MAP90.txt");
                Assert.Equal(first, map.tiles);

                // A map lower than 30 rows.
                File.WriteAllText(Path.Combine(root, "Content", "maps", "MAP91.txt"),
                    "TRANSITION\n1 1 1\n1 1 3\nBLOCK\n1 9\nMAP\nRANDOM 20 20\n");
                BoardMap low = new BoardMap();
                low.LoadMapFile("MAP91.txt");
                Assert.Equal((20, 20), (low.mapWidth, low.mapHeight));
            }
            finally
            {
                GameCore.Assets = assets;
            }
        }

        [Fact]
        public void TransitionJustRightOfAPieceIsSeenOnItsRight()
        {
            BoardManager boardManager = new BoardManager();
            BoardElementMobile piece = new BoardElementMobile();
            piece.graphicMetadata.Size = new Pair<int, int>(2, 2);
            piece.SetWorldAndMapPosition(new Pair<int, int>(5, 5));
            // The 2 by 2 piece at (5, 5) covers columns 5 and 6 and rows 5 and 6. Column 7 on row
            // 6 touches only its right side.
            boardManager.map.transitions.Add(new MapTransition(3, new Pair<int, int>(7, 6)));

            Assert.True(boardManager.SurroundingTransitionRight(piece));
            Assert.False(boardManager.SurroundingTransitionLeft(piece));
        }

        [Fact]
        public void PathFindersSearchAfreshOnEachCall()
        {
            BoardManager boardManager = new BoardManager();
            BoardMap map = boardManager.map;
            // An open 20 by 20 map of tile 0, with its 5 by 5 compact grid of code 0.
            map.mapWidth = map.mapHeight = 20;
            for (int y = 0; y < 20; y++)
                map.tiles.Add(new List<int>(new int[20]));
            for (int y = 0; y < 5; y++)
                map.compactTiles.Add(new List<int>(new int[5]));
            BoardElementMobile hero = new BoardElementMobile();
            hero.graphicMetadata.Size = new Pair<int, int>(1, 1);
            hero.SetWorldAndMapPosition(new Pair<int, int>(5, 5));
            boardManager.colliders.Add(hero);
            BoardPathFinderDijkstra tiles = new BoardPathFinderDijkstra(boardManager);
            BoardPathFinderDijkstraCompact cells = new BoardPathFinderDijkstraCompact(boardManager);
            Func<int, int, Func<BoardElementMobile, Movement>, Movement> toward = (x, y, finder) =>
            {
                // The queue is cleared so each call has one target. A finder that reused an
                // earlier search would then point the wrong way.
                hero.target.Clear();
                hero.target.Enqueue(new Pair<int, int>(x, y));
                return finder(hero);
            };

            Assert.Equal(Movement.Up, toward(5, 2, tiles.DoIt));
            Assert.Equal(Movement.Left, toward(4, 5, tiles.DoIt));
            // The compact finder works in 4-tile cells: tile x 5 is in cell column 1, x 13 in
            // column 3 and x 1 in column 0, hence Right and then Left.
            Assert.Equal(Movement.Right, toward(13, 5, cells.DoIt));
            Assert.Equal(Movement.Left, toward(1, 5, cells.DoIt));
        }

        [Fact]
        public void DefenseWardsOffHitsLevelNineHitsHarderAndAFallenBossLeavesNothingToStrike()
        {
            GameCore gameCore = Engine.NewHeroOnMap("FIGHTER");
            Player hero = gameCore.player;
            // Both sides get a million HP, so nobody dies during the 200 rounds below.
            hero.MaxHP = 1000000;
            hero.HP = hero.MaxHP;
            Enemy enemy = GameContent.dEnemiesMetadata[7].Factory();
            enemy.MaxHP = 1000000;
            enemy.HP = enemy.MaxHP;
            enemy.Attack = 5;
            gameCore.enemies.Clear();
            gameCore.enemies.Add(enemy);
            int hits = 0;
            // Counts every Damage label. Only the hero's defense changes between the two runs, so
            // fewer labels at 30 than at 0 shows defense turning hits away.
            gameCore.ScoreLabel += e => hits += e.type == eScoreType.Damage ? 1 : 0;
            Func<int, int> hitsThrough = defense =>
            {
                hero.Defense = defense;
                hits = 0;
                hero.board.Surroundings.Clear();
                hero.board.Surroundings.Add(Tuple.Create(BoardElementType.Enemy, 0));
                for (int i = 0; i < 200; i++)
                    Combat.Attack();
                return hits;
            };
            Assert.True(hitsThrough(0) > hitsThrough(30));

            // A level-9 enemy's damage dice, over 300 rolls, must reach at least 11 and never pass
            // 20.
            List<int> rolls = Enumerable.Range(0, 300).Select(i => Dice.ResolveDice(new EnemyMetadata { Level = 9 }.Factory().Damage)).ToList();
            Assert.InRange(rolls.Max(), 11, 20);

            Boss boss = GameContent.bossesMetadata[0].Factory(gameCore);
            // With 1 HP against Attack 100, the boss falls to the first blow and leaves
            // gameCore.bosses.
            boss.HP = 1;
            hero.Attack = 100;
            gameCore.bosses.Add(boss);
            hero.board.Surroundings.Clear();
            hero.board.Surroundings.Add(Tuple.Create(BoardElementType.Boss, gameCore.bosses.IndexOf(boss)));
            Combat.Attack();
            Assert.DoesNotContain(boss, gameCore.bosses);
            // Surroundings still names the fallen boss's index. The second attack must strike
            // nothing and leave the enemy list as it was.
            Combat.Attack();
            Assert.Equal(new[] { enemy }, gameCore.enemies);
        }

        [Fact]
        public void LoreCutsAWordLongerThanARow()
        {
            LorePage page = new LorePage();
            // 31 characters with a 25-letter word, wider than the 10-character rows.
            page.paragraphs.Add("A " + new string('W', 25) + " END");
            page.SetPanelPages(10);

            List<string> rows = page.outputPages.SelectMany(rowsOfPage => rowsOfPage).ToList();
            Assert.All(rows, row => Assert.InRange(row.Length, 1, 10));
            // Joining the rows gives the paragraph back, so cutting the long word loses and adds
            // no character, spaces included.
            Assert.Equal(page.paragraphs[0], string.Concat(rows));
        }

        [Fact]
        public void SaveFileBringsTheHeroBackAtItsLevelWithItsItemsAndWornEquipment()
        {
            GameCore played = Engine.NewHero("SAVED");
            Player hero = played.player;
            // A million XP must bring the loaded hero to the highest level its class defines.
            hero.XP = 1000000;
            hero.inventory.Add(ItemFactory.GenerateWeapon(27, new Pair<int, int>()));
            hero.inventory.Add(ItemFactory.GenerateArmor(39, new Pair<int, int>()));
            hero.inventory.Add(ItemFactory.GeneratePotion((int)eItem.GreenLifePotion, new Pair<int, int>()));
            // Wears the best items before saving, so the save holds worn equipment too.
            hero.CheckEquip();
            string file = "GameTests-" + Guid.NewGuid().ToString("N") + ".xml";
            new SaveGame(played).SavePlayerFile(file);

            GameCore loaded = Engine.NewGameCore();
            SaveGame save = new SaveGame().LoadPlayerFile(file);
            // The save lands in the program's base directory under a unique name, and is deleted
            // once read.
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file));
            save.SetupLoadPlayer(loaded);

            Player back = loaded.player;
            Assert.Equal(GameContent.classes[hero.ClassID].levels.Max(l => l.LevelMetadataID), back.Level);
            // Items come back in the same order with the same ids and Uids. Each equipment slot
            // comes back with the same Uid, and empty slots stay null.
            Assert.Equal(hero.inventory.Select(i => (i.ID, i.Uid)), back.inventory.Select(i => (i.ID, i.Uid)));
            Assert.Equal(hero.equip.allEquip.Select(i => i?.Uid), back.equip.allEquip.Select(i => i?.Uid));
            // Every worn item must also be found in the loaded inventory.
            Assert.All(back.equip.allEquip.Where(i => i != null), i => Assert.Contains(i, back.inventory));
        }

        [Fact]
        public void EquipTakesTheStrongestOfEachKind()
        {
            Engine.NewGameCore();
            Player hero = new Player();
            hero.SetupNewPlayer(0, "Squire", 1);
            List<ItemMetadata> weapons = GameContent.itemsMetadata.FindAll(m => m.ItemTypeID == (int)eItemType.Weapon);
            List<ItemMetadata> armors = GameContent.itemsMetadata.FindAll(m => m.ItemTypeID == (int)eItemType.Armor);
            List<ItemMetadata> shields = GameContent.itemsMetadata.FindAll(m => m.ItemTypeID == (int)eItemType.Shield);
            weapons.ForEach(m => hero.inventory.Add(ItemFactory.GenerateWeapon(m.ItemMetadataID, new Pair<int, int>())));
            armors.ForEach(m => hero.inventory.Add(ItemFactory.GenerateArmor(m.ItemMetadataID, new Pair<int, int>())));
            shields.ForEach(m => hero.inventory.Add(ItemFactory.GenerateShield(m.ItemMetadataID, new Pair<int, int>())));

            // For each kind, CheckEquip wears the item whose first attribute, its Attack or
            // Defense, is highest.
            hero.CheckEquip();

            int attack = weapons.Max(m => Convert.ToInt32(m.Attributes[0]));
            int armor = armors.Max(m => Convert.ToInt32(m.Attributes[0]));
            int shield = shields.Max(m => Convert.ToInt32(m.Attributes[0]));
            Assert.Equal((attack, armor, shield), (hero.equip.RightHand.Attack, hero.equip.Body.Defense, hero.equip.LeftHand.Defense));
            // Attack is the base plus the weapon, and Defense is the base plus the best armor plus
            // the best shield.
            Assert.Equal(hero.BaseAttack + attack, hero.Attack);
            Assert.Equal(hero.BaseDefense + armor + shield, hero.Defense);
            // allEquip has four slots: an empty first slot here, then body, right hand and left
            // hand.
            Assert.Equal(new Item[] { null, hero.equip.Body, hero.equip.RightHand, hero.equip.LeftHand }, hero.equip.allEquip);

            // With the worn weapon gone, CheckEquip picks again from the rest, which can tie it
            // but not beat it.
            hero.inventory.Remove(hero.equip.RightHand);
            hero.CheckEquip();
            Assert.True(hero.equip.RightHand.Attack <= attack);
        }

        [Fact]
        public void ShopPricesFollowStrengthAndBuyingTakesTheGold()
        {
            GameCore gameCore = Engine.NewGameCore();
            Player hero = gameCore.player;
            hero.SetupNewPlayer(0, "Buyer", 1);
            List<Item> goods = gameCore.shop.inventory;

            Assert.NotEmpty(goods);
            foreach (Item item in goods)
            {
                // Strength is Attack for a weapon, Defense for armor and shield, and Points for a
                // potion. Every price must be that times Shop.PricePerPoint.
                int strength = item is Weapon w ? w.Attack : item is Armor a ? a.Defense : item is Shield s ? s.Defense : ((Potion)item).Points;
                Assert.Equal(Shop.PricePerPoint * strength, item.Value);
            }

            int index = goods.Count - 1;
            // One gold short: Buy returns null and takes nothing.
            hero.Gold = goods[index].Value - 1;
            Assert.Null(hero.Buy(index, gameCore.shop));
            Assert.Equal(goods[index].Value - 1, hero.Gold);

            // Five gold over: the price is taken, leaving exactly 5.
            hero.Gold = goods[index].Value + 5;
            Item bought = hero.Buy(index, gameCore.shop);
            Assert.Equal(5, hero.Gold);
            // After the sale the shop still reports that id at the same index, and the bought
            // item's board is on the Shop map.
            Assert.Equal(gameCore.shop.GetItemID(index), bought.ID);
            Assert.Equal((int)MapsNome.Shop, bought.board.Map);
        }
    }
}
