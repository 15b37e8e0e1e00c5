using Microsoft.Xna.Framework;

namespace RAID
{
    /// <summary>
    /// A door or a window: two adjacent cells, given by their screen positions, and the number
    /// that ties a door to the roof of its room.
    /// </summary>
    class door
    {
        public bool Active;
        public int Number;
        public Vector2 Side_A;
        public Vector2 Side_B;
        /// <summary>
        /// The middle between the two cells' centres, each half a cell in from its corner.
        /// </summary>
        public Vector2 Center;

        public door(Vector2 side_a, Vector2 side_b, int number)
        {
            Side_A = side_a;
            Side_B = side_b;
            Number = number;
            Center = (side_a + side_b) / 2 + new Vector2(16, 16);
            Active = true;
        }
    }
}
