/*
 * Holds one spray effect at a position and angle, with a counter that starts at 20.
 */
using Microsoft.Xna.Framework;

namespace RAID
{
    class spray
    {

        public float Counter;
        public float Angle;
        public Vector2 Position;
        public float Counter_Max = 20.0f;

        public spray(Vector2 position, float angle)
        {
            Position = position;
            Angle = angle;
            Counter = Counter_Max;
        }
    }
}
