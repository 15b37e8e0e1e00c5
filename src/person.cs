/*
 * Holds the state of one figure in the scene, and works out fixed offset points for figures that
 * are not innocents. The full constructor draws a random Number. For any type other than Innocent,
 * it uses that Number to pick one of ten preset layouts: offsets for the button, pool, two shots
 * and spray, a gun sound name and a flash distance. Each offset is also stored as an angle in
 * degrees and a length. These are computed from a position shifted by (16, 16), and the shift is
 * undone before the constructor returns. The short constructor sets only type, life and a 60-step
 * timer.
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
    class person
    {
        public bool Active;
        /// <summary>
        /// Dead and the flags that follow start false; neither constructor sets them.
        /// </summary>
        public bool Dead;
        public bool Was_Sniped;
        public bool Shot_Gun;
        public bool Cheap_Shot;
        public bool Bystander_Killed;

        /// <summary>
        /// Holds a sound name that only the full constructor sets, and only for non-innocent types;
        /// innocents and the short constructor leave it null.
        /// </summary>
        public string Gun_Sound;

        public int Button;
        public int Life;
        /// <summary>
        /// Both constructors copy Life after the zero-to-one fix, so Life_Max always equals the
        /// starting Life.
        /// </summary>
        public int Life_Max;
        /// <summary>
        /// The full constructor never sets Time, so it starts at zero there; the short constructor
        /// sets it to Time_Max.
        /// </summary>
        public int Time;
        public int Time_Max;
        public int Frame;
        public int Counter;
        /// <summary>
        /// The animation, recoil, flash and pool ceilings keep these defaults; neither constructor
        /// changes them.
        /// </summary>
        public int Anim_Speed = 20;
        public int Recoil;
        public int Recoil_Max = 5;
        /// <summary>
        /// Drawn in the full constructor and used to pick the layout for non-innocents; it stays 0
        /// in the short constructor.
        /// </summary>
        public int Number;
        /// <summary>
        /// Set per layout by the full constructor; innocents and the short constructor leave it 0.
        /// </summary>
        public int Flash_Distance;

        public float Rotation;
        public float Target_Rotation;
        public float Flash;
        public float Flash_Rotation;
        public float Flash_Max = 10;
        public float Pool;
        public float Pool_Max = 300;

        public person_type Type;

        public Vector2 Position;
        public Vector2 Target_Position;
        /// <summary>
        /// Comes from the full constructor's grid argument; the short constructor leaves it at (0,
        /// 0).
        /// </summary>
        public Vector2 Grid;
        public Vector2 Direction;
        /// <summary>
        /// Each *_Position below is an offset relative to the figure, not a screen point, and the
        /// matching *_Angle and *_Distance fields hold its direction in degrees and its length.
        /// </summary>
        public Vector2 Button_Position;
        public Vector2 Pool_Position;
        public Vector2 Shot1_Position;
        public Vector2 Shot2_Position;
        public Vector2 Spray_Position;

        /// <summary>
        /// For innocents every angle and distance stays zero except Button_Distance, which is set
        /// to 50.
        /// </summary>
        public float Button_Angle;
        public float Button_Distance;
        public float Pool_Angle;
        public float Pool_Distance;
        public float Shot1_Angle;
        public float Shot1_Distance;
        public float Shot2_Angle;
        public float Shot2_Distance;
        public float Spray_Angle;
        public float Spray_Distance;

        /// <summary>
        /// Full constructor for a placed figure: takes type, position, grid cell, a life value and
        /// a timer ceiling.
        /// </summary>
        public person(person_type type, Vector2 position, Vector2 grid, int life, int time_max)
        {
            Type = type;
            Position = position;
            Grid = grid;
            // Zero life becomes 1, so a new figure never starts at zero life; negative values pass
            // through unchanged.
            if (life == 0)
                life = 1;
            Life = life;
            // Stored as given, with no check for zero or negative values.
            Time_Max = time_max;
            Life_Max = Life;
            Active = true;
            // Drawn for every type, but only read below for non-innocents.
            Number = MyMath.GetRandomInteger(0, 9);
            // Innocents get only a button angle of 0 and a distance of 50. No offsets, sound or
            // flash distance are set for them.
            if (type == person_type.Innocent)
            {
                Button_Angle = 0;
                Button_Distance = 50;
            }
            else
            {
                // Shifts Position by (16, 16) only while the offsets are converted. The distances
                // do not depend on this shift, because Vector2.Distance(P, P + o) is just the
                // length of o. The angles are taken from the shifted point through MyMath.PointTo
                // and GetAngle.
                Position += new Vector2(16, 16);
                // Each branch fixes one layout. For example, in Number 0 the button offset (24,
                // -20) gives Button_Distance √(576 + 400) ≈ 31.24.
                if (Number == 0)
                {
                    Button_Position = new Vector2(24, -20);
                    // MathHelper.ToDegrees treats GetAngle's result as radians, so every stored
                    // angle is in degrees.
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(-18, 106);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    // Shot1 (-24, 115) gives Shot1_Distance √(576 + 13225) = √13801 ≈ 117.48.
                    Shot1_Position = new Vector2(-24, 115);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(-16, 96);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(-23, 46);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    // Number 0 shares gun_rifle with Number 4.
                    Gun_Sound = "gun_rifle";
                    Flash_Distance = 60;
                }
                else if (Number == 1)
                {
                    Button_Position = new Vector2(-33, -45);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(3, 59);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(8, 62);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(0, 52);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(3, 23);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_hand";
                    Flash_Distance = 78;
                }
                else if (Number == 2)
                {
                    Button_Position = new Vector2(24, -40);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(0, 64);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(-5, 77);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(4, 55);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(6, 28);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_machine";
                    Flash_Distance = 123;
                }
                else if (Number == 3)
                {
                    Button_Position = new Vector2(-23, -18);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(23, 77);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(19, 84);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(29, 70);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(24, 41);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_shot";
                    Flash_Distance = 55;
                }
                else if (Number == 4)
                {
                    Button_Position = new Vector2(24, -21);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(-17, 76);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(-24, 76);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(0, 78);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(-22, 52);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_rifle";
                    Flash_Distance = 67;
                }
                else if (Number == 5)
                {
                    Button_Position = new Vector2(11, -43);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(-31, 9);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(-40, -3);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(-23, 12);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(2, 0);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_hand";
                    Flash_Distance = 91;
                }
                else if (Number == 6)
                {
                    Button_Position = new Vector2(-9, 14);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(56, 71);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(66, 89);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(52, 67);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(51, 0);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_shot";
                    Flash_Distance = 67;
                }
                else if (Number == 7)
                {
                    Button_Position = new Vector2(23, -38);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(-30, 80);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(-36, 115);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(-30, 77);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(-35, 30);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_machine";
                    Flash_Distance = 80;
                }
                else if (Number == 8)
                {
                    Button_Position = new Vector2(-24, -21);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(26, -32);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(-2, -42);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(29, -32);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(16, 0);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_shot";
                    Flash_Distance = 55;
                }
                else
                {
                    Button_Position = new Vector2(18, -45);
                    Button_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Button_Position)));
                    Button_Distance = Vector2.Distance(Position, Position + Button_Position);
                    Pool_Position = new Vector2(6, 80);
                    Pool_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Pool_Position)));
                    Pool_Distance = Vector2.Distance(Position, Position + Pool_Position);
                    Shot1_Position = new Vector2(15, 92);
                    Shot1_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot1_Position)));
                    Shot1_Distance = Vector2.Distance(Position, Position + Shot1_Position);
                    Shot2_Position = new Vector2(10, 72);
                    Shot2_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Shot2_Position)));
                    Shot2_Distance = Vector2.Distance(Position, Position + Shot2_Position);
                    Spray_Position = new Vector2(10, 33);
                    Spray_Angle = MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Position, Position + Spray_Position)));
                    Spray_Distance = Vector2.Distance(Position, Position + Spray_Position);
                    Gun_Sound = "gun_hand";
                    Flash_Distance = 88;
                }
            }
            // Restores the unshifted position, so the (16, 16) shift only affects the conversions
            // above and the figure keeps the position that was passed in.
            Position = position;
        }

        /// <summary>
        /// Short constructor: position, grid, Number and all offsets keep their default values.
        /// Time_Max is fixed at 60 and Time starts full.
        /// </summary>
        public person(person_type type, int life)
        {
            Type = type;
            // Same zero-to-one rule as the full constructor.
            if (life == 0)
                life = 1;
            Life = life;
            Life_Max = Life;
            Time_Max = 60;
            Time = Time_Max;
            Active = true;
        }
    }
}
