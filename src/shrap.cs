/*
 * Holds one sprite particle's state: texture, position, direction, tint, rotation, life, scale and
 * a Rot_Left flag. The constructor fills these from its arguments and from MyMath helpers.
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
    class shrap
    {
        public bool Rot_Left;

        public Texture2D Image;
        public Vector2 Position;
        public Vector2 Direction;

        public float Rotation;
        public float Life;
        public float Life_Max = 120;
        public float Scale;

        public Color Colour;

        public shrap(Texture2D image, Vector2 position, Vector2 direction, Color colour)
        {
            Image = image;
            Position = position;
            Direction = direction;
            Colour = colour;
            Rotation = MyMath.GetRandomInteger(0, 259);
            // Life begins at Life_Max, which is 120, because the field initialiser runs before
            // this body.
            Life = Life_Max;
            // Scale comes from MyMath.Lerp, called with bounds 0.25 and 1.0.
            Scale = MyMath.Lerp(0.25f, 1.0f);
            // Rot_Left is true only when the draw returns 0; any other result leaves it false.
            if (MyMath.GetRandomInteger(0, 1) == 0)
            {
                Rot_Left = true;
            }
            else
            {
                Rot_Left = false;
            }
        }
    }
}
