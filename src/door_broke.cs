/*
 * Holds one broken door piece with its position, direction, rotation and a countdown that starts
 * at 30.
 */
using Microsoft.Xna.Framework;

namespace RAID
{
    class door_broke
    {
        public bool Active;
        public Vector2 Position;
        public Vector2 Direction;
        public float Rotation;
        public float Time;
        public float Time_Max = 30.0f;

        public door_broke(Vector2 position, Vector2 direction, float rotation)
        {
            Position = position;
            Direction = direction;
            Rotation = rotation;
            Time = Time_Max;
            Active = true;
        }

        /// <summary>
        /// Sets only Active, leaving Time at 0 and the vectors at zero.
        /// </summary>
        public door_broke(bool active)
        {
            Active = active;
        }
    }
}
