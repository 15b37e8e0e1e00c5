using Microsoft.Xna.Framework;

namespace RAID
{
    /// <summary>
    /// A pickup that flies from Start to End, where its Value is added to the score, then fades
    /// as Counter counts down from Counter_Max.
    /// </summary>
    class drug
    {
        public bool Is_Moving;
        public int Type;
        public int Value;
        public float Counter;
        public float Counter_Max = 60;
        /// <summary>
        /// The start-to-end distance when the pickup was made.
        /// </summary>
        public float Distance;
        public Vector2 Start;
        public Vector2 End;

        public drug(Vector2 start, Vector2 end, int value)
        {
            Start = start;
            End = end;
            Value = value;
            Distance = Vector2.Distance(start, end);
            // One of the four pickup images.
            Type = MyMath.GetRandomInteger(0, 3);
            Counter = Counter_Max;
            Is_Moving = true;
        }
    }
}
