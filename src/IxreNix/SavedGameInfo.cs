/*
 * Plain save-game records: where the player stands, which items are held, and the player's stats.
 * Each record has a public parameterless constructor and public get/set properties, so serializers
 * that create an empty object and then set its properties can read and write them.
 */
using System;
using System.Xml.Serialization;

namespace IxreNix
{
    [Serializable()]
    public class SaveMapPosition
    {
        public int PreviousMap { get; set; }//map anteriormente visitado
        public int CurrentMap { get; set; }//map atual
        /// <summary>
        /// Position within CurrentMap.
        /// </summary>
        public Pair<int, int> Position { get; set; }//posicao nesse mapa

        public SaveMapPosition()
        { }
    }


    [Serializable()]
    public class SaveItem
    {
        /// <summary>
        /// This is the same int that ItemFactory.GenerateItemFromSaveFile turns back into an item.
        /// </summary>
        public int ItemID { get; set; }//atributos obrigatorios, como id
        /// <summary>
        /// Free-form extra item data kept as a string, which may be null when the one-argument
        /// constructor is used.
        /// </summary>
        public String Info { get; set; }//atributos adicionais em formato string

        public SaveItem()
        {}

        public SaveItem(int itemID)
        {
            ItemID = itemID;
        }

        public SaveItem(int itemID, String info)
        {
            ItemID = itemID;
            Info = info;
        }
    }
    [Serializable()]
    public class SavePlayer
    {
        public String Name { get; set; }
        public int ClassID { get; set; }
        public int XP { get; set; }
        public int MaxHP { get; set; }
        public int HP { get; set; }
        public int MaxMP { get; set; }
        public int MP { get; set; }
        public int Gold { get; set; }
       
        public SavePlayer()
        {}
    }
}
