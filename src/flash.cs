/*
 * Records a position and a counter that the constructor sets to its ceiling of 30.
 */
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;

namespace RAID
{
    class flash
    {
        public Vector2 Position;

        public float Counter;
        public float Counter_Max = 30;

        public flash(Vector2 position)
        {
            Position = position;
            // Counter_Max is initialised before the constructor body runs, so Counter gets 30
            // here.
            Counter = Counter_Max;
        }
    }
}
