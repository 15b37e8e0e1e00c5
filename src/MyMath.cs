/*
 * Static helpers for direction math and randomness. Angles are measured clockwise from straight up
 * (negative Y on screen), and one shared Random feeds every random helper.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;

namespace RAID
{
    static class MyMath
    {
        //This static class houses functions that are helpful for various math purposes

        static Random randomize = new Random();

        /// <summary>
        /// Atan2(X, -Y) gives radians from up: (0,-1) gives 0 and (1,0) gives π/2; GetVector
        /// reverses it.
        /// </summary>
        public static float GetAngle(Vector2 Vector)
        {
            return (float)Math.Atan2(Vector.X, -Vector.Y);
        }

        public static Vector2 GetVector(float Angle)
        {
            return new Vector2((float)Math.Sin(Angle), -(float)Math.Cos(Angle));
        }

        public static Vector2 PointTo(Vector2 Source, Vector2 Target)
        {
            Target -= Source;
            Target.Normalize();
            return Target;
        }

        /// <summary>
        /// Next excludes its upper bound, so passing Max + 1 makes both ends inclusive: (0, 3)
        /// returns 0 to 3.
        /// </summary>
        public static int GetRandomInteger(int Min, int Max)
        {
            return randomize.Next(Min, Max + 1);
        }

        public static double GetRandomDouble()
        {
            return randomize.NextDouble();
        }

        public static float Lerp(float a, float b)
        {
            return MathHelper.Lerp(a, b, (float)randomize.NextDouble());
        }

        /// <summary>
        /// Works in degrees with one correction only: -30 becomes 330 and 370 becomes 10.
        /// </summary>
        public static float WrapAngle360(float angle)
        {
            if (angle < 0)
                angle += 360;
            if (angle >= 360)
                angle -= 360;
            return angle;
        }

        /// <summary>
        /// Works in radians and turns the shortest way, capped by turnSpeed. From 3.0 toward -3.0
        /// the wrapped gap is about 0.28, so a speed of 0.1 gives 3.1.
        /// </summary>
        public static float Turn(float currentAngle, float desiredAngle, float turnSpeed)
        {
            float difference = MathHelper.WrapAngle(desiredAngle - currentAngle);
            difference = MathHelper.Clamp(difference, -turnSpeed, +turnSpeed);
            return MathHelper.WrapAngle(currentAngle + difference);
        }

        /// <summary>
        /// Each channel falls between 128 and 255.
        /// </summary>
        public static Color Color_Pastel()
        {
            return new Color(randomize.Next(128, 256), randomize.Next(128, 256), randomize.Next(128, 256));
        }

        public static Color Color_All()
        {
            return new Color(randomize.Next(0, 256), randomize.Next(0, 256), randomize.Next(0, 256));
        }
    }
}
