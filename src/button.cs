/*
 * Plain data for an on-screen button linked to a person type, holding current and target positions
 * and a flash timer.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;

namespace RAID
{
    class button
    {
        public bool Active;

        public person_type Type;

        public int Button;
        public int Person;

        /// <summary>
        /// Flash starts at zero; only its ceiling is preset.
        /// </summary>
        public float Flash_Max = 30;
        public float Flash;

        public Vector2 Position;
        public Vector2 Target_Position;
    }
}
