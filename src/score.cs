/*
 * One highscore entry; it is public so XmlSerializer can store it in SaveGameData.
 */
namespace RAID
{
    public class score
    {
        public string Name;
        public int Score;
        public int Level;
    }
}
