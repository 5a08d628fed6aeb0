using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace IxreNix
{
    [Serializable()]
    //informacao a salvar que identifica o status da quest
    public class QuestStatus
    {
        public int QuestID { get; set; }//id da quest
        public int Status { get; set; }//status atual
        public bool Complete { get; set; }//se ja estiver terminada

        public QuestStatus()
        { }
    }

    public class QuestBossPosition
    {
        public int BossID;
        public int Status;

        public int Map;
        public Pair<int, int> MapPosition;

        public QuestBossPosition()
        { }

    }

    public class QuestNPCPosition
    {
        public int NPCID;
        public int Status;

        public int Map;
        public Pair<int, int> MapPosition;

        public QuestNPCPosition()
        { }

    }

    //transição da quest
    public class QuestTransition
    {
        /// <summary>
        /// The quest status at which this transition applies.
        /// </summary>
        public int QuestStatus;//status da quest
        public String Entity;//entidade com o que pode falar (custom, ou NPC declarado, ou END)
        public int EntityId;//NPCID como identificador caso entity seja NPC
        public int EntityStatus;//status do NPC como current NPCQuestSentence

        public QuestTransition()
        { }
    }

    public class QuestLore
    {
        public int LoreID;
        public int NPCID;//NPCMetadataId para ir buscar imagem do NPC
        public int Status;//em que status da quest e que aparece
        public bool viewed;//se ja visualiza esta lore de modo a nao aparecer duas vezes

        public LoreContent loreContent;//referenciar lore

        public QuestLore()
        { }
    }

    //quest instance do cliente
    public class Quest
    {
        private static String path = AppDomain.CurrentDomain.BaseDirectory;//local do ficheiro a ler
        
        public int QuestID { get; set; }//id
        public String Name { get; set; }//NOME excel id
        public int Status { get; set; }//status atual
        public bool Complete { get; set; }//se esta terminada

        public List<QuestTransition> questTrasitions;//possibilidades de transicao

        public List<QuestLore> questLores;//possibilidades de apresentacao de lore

        public List<QuestNPCPosition> questNPCPositions;//posicoes a alterar de NPCs

        public List<QuestBossPosition> questBossPositions;//posicoes a alterar de Bosses

        public Quest()
        {
            Status = 0;
            Complete = false;
            questTrasitions = new List<QuestTransition>();
            questLores = new List<QuestLore>();

            questNPCPositions = new List<QuestNPCPosition>();
            questBossPositions = new List<QuestBossPosition>();
            
        }


        /// <summary>
        /// Moves to the next status and sets Complete again from whether an END transition exists
        /// at the new status.
        /// </summary>
        public void Up()
        {
            Status++;
            CheckComplete(Status);
        }

        /// <summary>
        /// Complete is reset to false when no END transition matches, so a status past END counts
        /// as incomplete.
        /// </summary>
        public void CheckComplete(int Status)
        {
            // A transition whose Entity is null throws here.
            QuestTransition qt = questTrasitions.Find(qtrans => qtrans.Entity.Equals("END") && qtrans.QuestStatus == Status);
            if (qt != null)
                Complete = true;
            else
                Complete = false;
        }

        /// <summary>
        /// Only the id is returned, not the name.
        /// </summary>
        public override String ToString()
        {
            return QuestID.ToString();
        }


    }


    [Serializable()]
    //informacao a salvar que identifica as lores da quest
    public class SaveLore
    {
        public int LoreID { get; set; }//id da lore terminada

        public SaveLore()
        { }
    }
}
