/*
 * Holds the highscore table: ten entries with matching display strings and scales, plus status
 * flags and a pending asynchronous result.
 */
using System;

using Microsoft.Xna.Framework.GamerServices;

namespace RAID
{
    class highscore
    {
        public bool Active;
        public bool New;
        public bool Entered;
        public bool Init;
        public IAsyncResult Keyboard_Result;
        public string[] Display = new string[10];
        public float[] Scale = new float[10];
        /// <summary>
        /// Starts as null entries; Create_Set and Load_Set need them filled in.
        /// </summary>
        public score[] Score = new score[10];


        public highscore(bool active)
        {
            Active = active;
        }
    }
}
