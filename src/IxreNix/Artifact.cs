/*
 * An Item subtype that adds no state of its own.
 */
namespace IxreNix
{
    public class Artifact : Item
    {
        public Artifact(GameCore gameCore)
        {
        }
    }
}
