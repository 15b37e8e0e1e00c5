/*
 * Draws one frame of the MIROVIA selection screen. It shows a background, a spinning coin under a
 * logo, the selected entry's title on a top bar, a sliding carousel of covers, a thumbnail strip
 * with a marker, control hints and an optional zooming cover. Every position comes from MIROVIA
 * state, which is only read here, so Image must be a valid index into both image_covers and
 * Titles. It never calls Begin or End, so the caller must already have begun spriteBatch. Draw
 * order sets the layering, because later sprites cover earlier ones.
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
    /// <summary>
    /// This is the main type for your game
    /// </summary>
    public partial class Game1 : Microsoft.Xna.Framework.Game
    {
        private void MIROVIA_Draw()
        {
            // y is the center row of the carousel and height is the center row of the thumbnail
            // strip; both are reused further down.
            int y = 300;
            int height = 154;
            spriteBatch.Draw(image_mirovia_back, Vector2.Zero, new Color(1f, 1f, 1f, 1f));
            // The coin turns about its own center by Coin, converted from degrees to radians. The
            // logo is drawn after it at the same point, so the logo stays upright on top.
            spriteBatch.Draw(image_mirovia_coin, new Vector2(640, 467), null, Color.White, MathHelper.ToRadians(Coin), new Vector2(image_mirovia_coin.Width / 2, image_mirovia_coin.Height / 2), 1f, SpriteEffects.None, 0f);
            spriteBatch.Draw(image_mirovia_logo, new Vector2(640, 467), null, Color.White, 0f, new Vector2(image_mirovia_logo.Width / 2, image_mirovia_logo.Height / 2), 1f, SpriteEffects.None, 0f);
            spriteBatch.Draw(image_mirovia_bar, new Vector2(640 - image_mirovia_bar.Width / 2, 72), Color.White);
            // The title is centered on the bar. The vertical origin uses the height of "0", so the
            // vertical placement does not depend on which glyphs the title contains.
            spriteBatch.DrawString(Font, Titles[MIROVIA.Image], new Vector2(640, 72 + image_mirovia_bar.Height / 2), Color.White, 0f, new Vector2(Font.MeasureString(Titles[MIROVIA.Image]).X / 2, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            // Cover i sits at x = 640 + (i - Image) * Duration_Max + Move_Amount, so Duration_Max
            // also acts as the spacing in pixels. The scale shrinks by 0.0001 per pixel of
            // distance from 640. For example, Duration_Max 200, Image 2, i 4 and Move_Amount 0
            // give x 1040, offset 400 and scale 0.21.
            for (int i = 0; i < image_covers.Length; i++)
            {
                if (MIROVIA.Move_Duration > 0)
                {
                    // During a move, the selected cover blends from its distance scale toward 0.3
                    // as Move_Duration/Duration_Max goes from 0 to 1. The neighbor on the side
                    // given by the sign of Move_Amount blends the other way, so the two covers
                    // trade sizes.
                    if (i == MIROVIA.Image)
                        spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), MathHelper.Lerp(0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), 0.3f, (float)MIROVIA.Move_Duration/MIROVIA.Duration_Max), SpriteEffects.None, 0f);
                    else if (MIROVIA.Move_Amount < 0 && i == MIROVIA.Image+1)
                        spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), MathHelper.Lerp(0.3f, 0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), (float)MIROVIA.Move_Duration/MIROVIA.Duration_Max), SpriteEffects.None, 0f);
                    else if (MIROVIA.Move_Amount > 0 && i == MIROVIA.Image-1)
                        spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), MathHelper.Lerp(0.3f, 0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), (float)MIROVIA.Move_Duration/MIROVIA.Duration_Max), SpriteEffects.None, 0f);
                    else
                        spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), 0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), SpriteEffects.None, 0f);
                }
                else
                {
                    spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), 0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), SpriteEffects.None, 0f);
                }
            }
            // At rest, the selected cover is redrawn after the loop at the center with scale 0.3,
            // so it lies on top of its neighbors.
            if (MIROVIA.Move_Duration == 0)
                spriteBatch.Draw(image_covers[MIROVIA.Image], new Vector2(640, y), null, Color.White, 0f, new Vector2(image_covers[MIROVIA.Image].Width / 2, image_covers[MIROVIA.Image].Height / 2), 0.3f, SpriteEffects.None, 0f);
            else
            {
                int i;
                // During a move, the neighbor picked by the sign of Move_Speed is redrawn on top
                // instead, using the same reverse blend as in the loop.
                if (MIROVIA.Move_Speed < 0)
                     i = MIROVIA.Image+1;
                else
                     i = MIROVIA.Image-1;
                // The index wraps: one below 0 becomes the last cover and one past the end becomes
                // 0. Its x is then computed from the wrapped index.
                if (i < 0) i = image_covers.Length - 1;
                if (i > image_covers.Length - 1) i = 0;
                spriteBatch.Draw(image_covers[i], new Vector2(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount, y), null, Color.White, 0f, new Vector2(image_covers[i].Width / 2, image_covers[i].Height / 2), MathHelper.Lerp(0.3f, 0.25f - 0.0001f * Math.Abs(640 + i * MIROVIA.Duration_Max - MIROVIA.Image * MIROVIA.Duration_Max + MIROVIA.Move_Amount - 640), (float)MIROVIA.Move_Duration/MIROVIA.Duration_Max), SpriteEffects.None, 0f);
            }
            for (int i = 0; i < image_covers.Length; i++)
            {
                // Origin is the left edge and vertical middle, so thumbnail i starts at x 64 + i *
                // MIROVIA.Width on row 154.
                spriteBatch.Draw(image_covers[i], new Vector2(64 + i * MIROVIA.Width, height), null, Color.White, 0f, new Vector2(0f, image_covers[i].Height / 2), MIROVIA.Scale, SpriteEffects.None, 0f);
            }
            // The arrow's origin is its top middle, so it hangs centered just below thumbnail
            // Image. The scaled size of cover 0 stands for every thumbnail's size.
            spriteBatch.Draw(image_mirovia_arrow, new Vector2(64 + (image_covers[0].Width / 2) * MIROVIA.Scale + MIROVIA.Image * MIROVIA.Width, height + (image_covers[0].Height / 2) * MIROVIA.Scale), null, Color.LightGreen, 0f, new Vector2(image_mirovia_arrow.Width / 2, 0f), 1f, SpriteEffects.None, 0f);
            // The origin is the top middle, so the controls image ends exactly at row 648.
            spriteBatch.Draw(image_mirovia_controls, new Vector2(640, 648 - image_mirovia_controls.Height), null, Color.White, 0f, new Vector2(image_mirovia_controls.Width / 2, 0f), 1f, SpriteEffects.None, 0f);
            // The back icon's left edge is at 128 and its bottom edge at 648. Its label is drawn 5
            // px to its right, 2 px lower and at 0.75 scale.
            spriteBatch.Draw(image_control_back, new Vector2(128f, 648 - image_control_back.Height / 2), null, Color.White, 0f, new Vector2(0f, image_control_back.Height / 2), 1f, SpriteEffects.None, 0f);
            spriteBatch.DrawString(Font, "BACK", new Vector2(128 + image_control_back.Width + 5, 648 - image_control_back.Height / 2 + 2), Color.White, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 0.75f, SpriteEffects.None, 0f);

            // This is drawn last, over everything. While Zoom_Timer is positive, the selected
            // cover slides from (640, y) to (640, 360) and grows from 0.3 to full size as
            // Zoom_Timer/Zoom_Timer_Max rises to 1.
            if (MIROVIA.Zoom_Timer > 0f)
                spriteBatch.Draw(image_covers[MIROVIA.Image], Vector2.Lerp(new Vector2(640, y), new Vector2(640, 360), MIROVIA.Zoom_Timer / MIROVIA.Zoom_Timer_Max), null, Color.White, 0f, new Vector2(image_covers[MIROVIA.Image].Width / 2, image_covers[MIROVIA.Image].Height / 2), MathHelper.Lerp(0.3f, 1f, MIROVIA.Zoom_Timer / MIROVIA.Zoom_Timer_Max), SpriteEffects.None, 0f);

        }
    }
}
