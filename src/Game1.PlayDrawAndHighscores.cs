/*
 * Draws the gameplay screen, or a pause menu built around a video frame while paused, and runs the
 * highscore screen: its input, its drawing and the entry of a new score. The game scene layers the
 * ground, level, door, sniper, rules card, get-ready prompt, pickups, bullet trace, white flash,
 * red lose fade and trial prompt in that call order. Spray_Move and Drug_Move tick per-item
 * counters and remove expired items; Drug_Move also adds a pickup's value to Score_Target when it
 * arrives. Highscores_Draw shows nothing until Highscores_Init has filled Display and Scale and
 * set Highscore.Init. Highscores_Name_Entry is polled each call, steering Highscore.New, Entered
 * and Keyboard_Result until it requests a save and fades to the title.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Media;
using Microsoft.Xna.Framework.Input;

namespace RAID
{
    /// <summary>
    /// This is the main type for your game
    /// </summary>
    public partial class Game1 : Microsoft.Xna.Framework.Game
    {
        /// <summary>
        /// Draw the game while in the main gameplay state.
        /// </summary>
        void Play_Draw()
        {
            // The whole game scene is drawn only when not paused; otherwise the pause menu is
            // drawn.
            if (Pause == false)
            {
                // The ground image for the current Ground index is placed at the screen origin
                // before everything else in this method.
                spriteBatch.Draw(image_ground[Ground], Vector2.Zero, Color.White);

                Level_Draw();

                //Draw door
                if (Door_Broke.Active == true)
                    spriteBatch.Draw(image_door, Door_Broke.Position, null, new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0f, 255f, Door_Broke.Time / Door_Broke.Time_Max)), MathHelper.ToRadians(Door_Broke.Rotation), new Vector2(image_door.Width / 2, image_door.Height / 2), 1f, SpriteEffects.None, 0f);

                //Sniper Rifle
                if (Lose == false && Sniper_Active == true && Show_Rules == false)
                {
                    // Both branches centre the rifle on Sniper_Position; only while Place_Sniper
                    // is set does it turn by ROT, which is taken as degrees.
                    if (Place_Sniper == true)
                        spriteBatch.Draw(image_sniper, Sniper_Position, null, Color.White, MathHelper.ToRadians(ROT), new Vector2(image_sniper.Width / 2, image_sniper.Height / 2), 1f, SpriteEffects.None, 0f);
                    else
                        spriteBatch.Draw(image_sniper, Sniper_Position, null, Color.White, 0f, new Vector2(image_sniper.Width / 2, image_sniper.Height / 2), 1f, SpriteEffects.None, 0f);
                }

                #region Draw Rules
                // Only stages 0, 4, 6, 7 and 22 have a rules card; on other stages nothing is
                // drawn here. Each card is centred on 1280x720 using image_rules1's half-size as
                // its origin.
                if (Show_Rules == true)
                {
                    if (Stage == 0)
                        spriteBatch.Draw(image_rules1, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(image_rules1.Width / 2, image_rules1.Height / 2), 1f, SpriteEffects.None, 0f);

                    if (Stage == 4)
                        spriteBatch.Draw(image_rules5, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(image_rules1.Width / 2, image_rules1.Height / 2), 1f, SpriteEffects.None, 0f);

                    if (Stage == 6)
                        spriteBatch.Draw(image_rules7, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(image_rules1.Width / 2, image_rules1.Height / 2), 1f, SpriteEffects.None, 0f);
                    
                    if (Stage == 7)
                        spriteBatch.Draw(image_rules8, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(image_rules1.Width / 2, image_rules1.Height / 2), 1f, SpriteEffects.None, 0f);
                    
                    if (Stage == 22)
                        spriteBatch.Draw(image_rules23, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(image_rules1.Width / 2, image_rules1.Height / 2), 1f, SpriteEffects.None, 0f);
                }
                #endregion

                // The scale is Lerp(2, 1, Music_Countdown / 120): a countdown of 120 gives 1, 60
                // gives 1.5, and it nears 2 as the countdown nears 0.
                if (Breached == true && Music_Countdown > 0)
                    spriteBatch.Draw(image_getready, new Vector2(640, 360), null, Color.White, 0f, new Vector2(image_getready.Width / 2, image_getready.Height / 2), MathHelper.Lerp(2f, 1f, Music_Countdown / 120f), SpriteEffects.None, 0f);

                // Pickups are drawn after the rules card and get-ready prompt, so they appear
                // above them in this call order.
                Drug_Draw();

                // Alpha is Bullet_Counter / Bullet_Counter_Max scaled to 255, so the trace fades
                // out as its counter runs down. The origin is the top centre, so the image extends
                // from Bullet_Position along Bullet_Rotation.
                if (Bullet_Counter > 0f)
                    spriteBatch.Draw(image_bullet, Bullet_Position, null, new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0f, 255f, Bullet_Counter / Bullet_Counter_Max)), Bullet_Rotation, new Vector2(image_bullet.Width / 2, 0), 1f, SpriteEffects.None, 0f);

                // A full-screen white wash whose alpha is Screen_Flash / 10 of 255: a value of 10
                // is opaque and 5 gives 127.
                if (Screen_Flash > 0)
                    spriteBatch.Draw(image_box, new Rectangle(0, 0, 1280, 720), new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0f, 255f, Screen_Flash / 10f)));

                #region Lose Sequence
                // The red overlay peaks at Lose_Counter 120: from 0 to 120 the alpha rises from 0
                // to 255, and from 120 to 240 it falls back to 0 (180 gives 127).
                if (Lose == true)
                {
                    // Above 120, (Lose_Counter - 120) / 120 drives the fade-out; at or below 120,
                    // Lose_Counter / 120 drives the fade-in.
                    if (Lose_Counter > 120f)
                        spriteBatch.Draw(image_box, new Rectangle(0, 0, 1280, 720), new Color((byte)255, (byte)0, (byte)0, (byte)MathHelper.Lerp(255f, 0f, (Lose_Counter - 120f) / 120f)));
                    else
                        spriteBatch.Draw(image_box, new Rectangle(0, 0, 1280, 720), new Color((byte)255, (byte)0, (byte)0, (byte)MathHelper.Lerp(0f, 255f, Lose_Counter / 120f)));
                }
                #endregion

                #region Trial Mode Continue
                // The continue prompt appears only in trial mode once Stage reaches Trial_Level
                // exactly.
                if (Guide.IsTrialMode == true && Stage == Trial_Level)
                {
                    // The bar is centred on the screen at (640, 360), and every prompt row below
                    // is laid out on the same centre line.
                    spriteBatch.Draw(image_mirovia_bar, new Vector2(640 - image_mirovia_bar.Width / 2, 360 - image_mirovia_bar.Height / 2), Color.White);

                    spriteBatch.Draw(image_mirovia_bar, new Vector2(640 - image_mirovia_bar.Width / 2, 360 - image_mirovia_bar.Height / 2), Color.White);
                    // The yellow heading is drawn only while Pause_Counter is below 15, so its
                    // visibility follows that counter.
                    if (Pause_Counter < 15)
                        spriteBatch.DrawString(Font, "CONTINUE?", new Vector2(640 - Font.MeasureString("CONTINUE?").X / 2, 360 - Font.MeasureString("0").Y / 2 + 2), Color.Yellow);

                    // The button icon is right-aligned to x 1152, and its label ends 5 pixels to
                    // the left of the icon.
                    spriteBatch.Draw(image_a, new Vector2(1152 - image_b.Width, 360 - image_b.Height / 2), Color.White);
                    spriteBatch.DrawString(Font, "UNLOCK FULL GAME", new Vector2(1152 - image_b.Width - 5 - Font.MeasureString("UNLOCK FULL GAME").X, 360 - Font.MeasureString("0").Y / 2 + 2), Color.White);

                    // The back control sits at x 128, with its label starting 5 pixels to its
                    // right.
                    spriteBatch.Draw(image_control_back, new Vector2(128, 360 - image_control_back.Height / 2), Color.White);
                    spriteBatch.DrawString(Font, "QUIT GAME", new Vector2(128 + image_control_back.Width + 5, 360 - Font.MeasureString("0").Y / 2 + 2), Color.White);
                }
                #endregion
            }
            else
            {
                // Nothing is drawn while Guide_Paused is set, leaving the screen to the system
                // guide.
                if (Guide_Paused == false)
                {
                    // A new frame is fetched only while the video is not stopped; otherwise the
                    // last fetched texture is drawn again.
                    if (player.State != MediaState.Stopped)
                    {
                        videoTexture = player.GetTexture();
                    }

                    if (videoTexture != null)
                        spriteBatch.Draw(videoTexture, new Vector2(1280 / 2, 720 / 2), null, Color.White, 0f, new Vector2(videoTexture.Width / 2, videoTexture.Height / 2), 1f, SpriteEffects.None, 0f);

                    // Rows are placed relative to the video: the bar, heading and controls sit on
                    // its bottom edge at 360 plus half its height.
                    spriteBatch.Draw(image_mirovia_bar, new Vector2(640 - image_mirovia_bar.Width / 2, 360 + videoTexture.Height / 2 - image_mirovia_bar.Height / 2), Color.White);
                    if (Pause_Counter < 15)
                        spriteBatch.DrawString(Font, "PAUSE", new Vector2(640 - Font.MeasureString("PAUSE").X / 2, 360 + videoTexture.Height / 2 - Font.MeasureString("0").Y / 2 + 2), Color.Yellow);

                    // The label is right-aligned against the button icon, 5 pixels to its left, as
                    // in the trial prompt.
                    spriteBatch.Draw(image_b, new Vector2(1152 - image_b.Width, 360 + videoTexture.Height / 2 - image_b.Height / 2), Color.White);
                    spriteBatch.DrawString(Font, "RETURN TO GAME", new Vector2(1152 - image_b.Width - 5 - Font.MeasureString("RETURN TO GAME").X, 360 + videoTexture.Height / 2 - Font.MeasureString("0").Y / 2 + 2), Color.White);

                    spriteBatch.Draw(image_control_back, new Vector2(128, 360 + videoTexture.Height / 2 - image_control_back.Height / 2), Color.White);
                    spriteBatch.DrawString(Font, "QUIT GAME", new Vector2(128 + image_control_back.Width + 5, 360 + videoTexture.Height / 2 - Font.MeasureString("0").Y / 2 + 2), Color.White);

                    // The title is centred on the video's top edge.
                    spriteBatch.Draw(image_ranger_title, new Vector2(640, 360 - videoTexture.Height / 2), null, Color.White, 0f, new Vector2(image_ranger_title.Width / 2, image_ranger_title.Height / 2), 1f, SpriteEffects.None, 0f);

                    // The button icon is centred on the video's top-left corner; the volume icon
                    // starts 5 pixels past its right half.
                    spriteBatch.Draw(image_a, new Vector2(640 - videoTexture.Width / 2, 360 - videoTexture.Height / 2), null, Color.White, 0f, new Vector2(image_a.Width / 2, image_a.Height / 2), 1f, SpriteEffects.None, 0f);

                    // The muted icon is shown only when the player volume is exactly 0; any other
                    // volume shows the normal icon.
                    if (player.Volume == 0f)
                        spriteBatch.Draw(image_volume0, new Vector2(640 - videoTexture.Width / 2 + image_a.Width / 2 + 5, 360 - videoTexture.Height / 2), null, Color.White, 0f, new Vector2(0, image_volume0.Height / 2), 1f, SpriteEffects.None, 0f);
                    else
                        spriteBatch.Draw(image_volume1, new Vector2(640 - videoTexture.Width / 2 + image_a.Width / 2 + 5, 360 - videoTexture.Height / 2), null, Color.White, 0f, new Vector2(0, image_volume1.Height / 2), 1f, SpriteEffects.None, 0f);
                }
            }
        }

        /// <summary>
        /// Timer for how long sprays will last.
        /// </summary>
        void Spray_Move()
        {
            // Each call takes one off every positive Counter, so a spray lives Counter calls. A
            // spray whose Counter is already zero or below is left as is.
            for (int a = 0; a < Spray.Count; a++)
            {
                if (Spray[a].Counter > 0f)
                {
                    Spray[a].Counter -= 1f;
                    if (Spray[a].Counter <= 0f)
                    {
                        // After RemoveAt, the index is stepped back so the element that shifted
                        // into this slot is not skipped.
                        Spray.RemoveAt(a);
                        a--;
                    }
                }
            }
        }

        /// <summary>
        /// Draw sprays as they take life.
        /// </summary>
        void Spray_Draw()
        {
            for (int a = 0; a < Spray.Count; a++)
            {
                // With t = Counter / Counter_Max, the alpha is t of 255 and the scale is Lerp(1,
                // 0.5, t). A fresh spray (t = 1) is opaque at half size; at t = 0.5 it is alpha
                // 127 at scale 0.75. The origin is the bottom centre.
                spriteBatch.Draw(image_spray, Spray[a].Position, null, new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0f, 255f, Spray[a].Counter / Spray[a].Counter_Max)), Spray[a].Angle, new Vector2(image_spray.Width / 2, image_spray.Height), MathHelper.Lerp(1f, 0.5f, Spray[a].Counter / Spray[a].Counter_Max), SpriteEffects.None, 0f);
            }
        }

        /// <summary>
        /// Drugs entering pickup and/or drug timer.
        /// </summary>
        void Drug_Move()
        {
            for (int a = 0; a < Drug.Count; a++)
            {
                // Start closes a fifth of its remaining gap to End on every call, moving or not. A
                // gap of 100 becomes 80, then 64, and drops below 5 on the 14th call.
                Drug[a].Start += (Drug[a].End - Drug[a].Start) / 5f;

                // Arrival is tested after the step above, and clearing Is_Moving means Value is
                // added to Score_Target only once.
                if (Drug[a].Is_Moving == true)
                {
                    //Increase Score
                    if (Vector2.Distance(Drug[a].Start, Drug[a].End) < 5f)
                    {
                        Drug[a].Is_Moving = false;
                        Score_Target += Drug[a].Value;
                    }
                }
                else
                {
                    // Once the pickup has arrived, its timer drains 5 per call when the Door list
                    // is empty and 1 per call otherwise.
                    if (Door.Count == 0)
                        Drug[a].Counter -= 5f;
                    else
                        Drug[a].Counter -= 1f;

                    if (Drug[a].Counter <= 0f)
                    {
                        // Stepping the index back keeps the loop from skipping the pickup that
                        // moves into this slot.
                        Drug.RemoveAt(a);
                        a--;
                    }
                }
            }
        }

        /// <summary>
        /// Draw pickups.
        /// </summary>
        void Drug_Draw()
        {
            for (int a = 0; a < Drug.Count; a++)
            {
                // The alpha follows Counter / Counter_Max. The scale is 1 minus the current
                // Start-to-End gap divided by Distance, so a gap of 40 with a Distance of 80 draws
                // at 0.5, reaching full size on arrival. The origin is the bottom centre.
                spriteBatch.Draw(image_drug[Drug[a].Type], Drug[a].Start, null, new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0f, 255f, Drug[a].Counter / Drug[a].Counter_Max)), 0f, new Vector2(image_drug[Drug[a].Type].Width / 2, image_drug[Drug[a].Type].Height), MathHelper.Lerp(1f, 0f, Vector2.Distance(Drug[a].Start, Drug[a].End) / Drug[a].Distance), SpriteEffects.None, 0f);

                // After arrival, a yellow "+Value" is drawn 35 pixels right of the pickup. Its y
                // is half the level image's height times Grid_Size above screen centre, less 4,
                // and it fades with the same counter.
                if (Drug[a].Is_Moving == false)
                    spriteBatch.DrawString(Font, "+" + Drug[a].Value, new Vector2(Drug[a].Start.X + 35, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), new Color((byte)255, (byte)255, (byte)0, (byte)MathHelper.Lerp(0f, 255f, Drug[a].Counter / Drug[a].Counter_Max)), 0f, new Vector2(0, 0), 1f, SpriteEffects.None, 0f);
            }
        }

        /// <summary>
        /// Check input for highscores.
        /// </summary>
        void Highscores_Nav()
        {
            // The state of only the primary pad is read.
            Control = GamePad.GetState((PlayerIndex)Primary_Pad);

            // A flag is cleared only when its button is released, so a held button triggers at
            // most once.
            if (Control.Buttons.Back == ButtonState.Released)
                Back_Pressed = false;

            if (Control.Buttons.B == ButtonState.Released)
                B_Pressed = false;

            // Back input is ignored while a save is pending, that is, while SaveGameRequested is
            // non-zero.
            if (SaveGameRequested == 0)
            {
                if ((Control.Buttons.Back == ButtonState.Pressed && Back_Pressed == false) ||
                    (Control.Buttons.B == ButtonState.Pressed && B_Pressed == false))
                {
                    // Either Back or B returns to the title. Both flags are set so that holding
                    // either button does not trigger again.
                    FadeTo(state.Title);

                    MySoundBank.PlayCue("click");
                    Back_Pressed = true;
                    B_Pressed = true;
                }
            }
        }

        /// <summary>
        /// Draw Highscores
        /// </summary>
        void Highscores_Draw()
        {
            // Until Highscores_Init has run, this draws nothing, since Display and Scale are not
            // filled yet.
            if (Highscore.Init == true)
            {
                spriteBatch.DrawString(Font, "NAME", new Vector2(128, 300), new Color(128, 0, 0), 0f, new Vector2(0, 0), 0.95f, SpriteEffects.None, 0f);
                spriteBatch.DrawString(Font, "SCORE", new Vector2(385, 300), new Color(128, 0, 0), 0f, new Vector2(0, 0), 0.95f, SpriteEffects.None, 0f);
                spriteBatch.DrawString(Font, "LEVEL", new Vector2(500, 300), new Color(128, 0, 0), 0f, new Vector2(0, 0), 0.95f, SpriteEffects.None, 0f);

                // Rows are 28 pixels apart and vertically centred from y 353 (300 + 28 + 25), so
                // the second row is at 381. Only the name uses its per-row scale.
                for (int a = 0; a < Highscore.Score.Length; a++)
                {
                    spriteBatch.DrawString(Font, Highscore.Score[a].Name, new Vector2(128, a * 28 + 300 + 28 + 25), Color.Black, 0f, new Vector2(0, Font.MeasureString("0").Y / 2), Highscore.Scale[a], SpriteEffects.None, 0f);
                    spriteBatch.DrawString(Font, Highscore.Display[a], new Vector2(385, a * 28 + 300 + 28 + 25), Color.Black, 0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.95f, SpriteEffects.None, 0f);
                    spriteBatch.DrawString(Font, Highscore.Score[a].Level.ToString(), new Vector2(500, a * 28 + 300 + 28 + 25), Color.Black, 0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.95f, SpriteEffects.None, 0f);
                }

                // The back hint is hidden while a save is pending, matching Highscores_Nav
                // ignoring input then.
                if (SaveGameRequested == 0)
                {
                    spriteBatch.Draw(image_control_back, new Vector2(1152 - image_control_back.Width, 648 - image_control_back.Height / 2), null, Color.White, 0f, new Vector2(0, image_control_back.Height / 2), 1f, SpriteEffects.None, 0f);
                    // The label's measured width is multiplied by 0.75 to match its draw scale, so
                    // it ends 5 pixels left of the icon.
                    spriteBatch.DrawString(Font, "BACK", new Vector2(1152 - image_control_back.Width - 5 - Font.MeasureString("BACK").X * 0.75f, 648 - image_control_back.Height / 2 + 2), Color.White, 0f, new Vector2(0, Font.MeasureString("0").Y / 2), 0.75f, SpriteEffects.None, 0f);
                }
            }
        }

        /// <summary>
        /// Fills the score text and the scale of each name once; Init_Title clears Init again.
        /// </summary>
        void Highscores_Init()
        {
            if (Highscore.Init == false)
            {
                // A name measuring 504 pixels gets a scale of 252 / 504 = 0.5, while short names
                // stay at 0.95. An empty name measures 0, the float division gives infinity, and
                // Min returns 0.95.
                for (int a = 0; a < Highscore.Score.Length; a++)
                {
                    Highscore.Display[a] = Highscore.Score[a].Score.ToString();
                    // A name is shrunk so that it ends before the SCORE column at x 385.
                    Highscore.Scale[a] = Math.Min(0.95f, (385 - 128 - 5) / Font.MeasureString(Highscore.Score[a].Name).X);
                }

                // Setting Init both lets Highscores_Draw show the table and stops later calls from
                // measuring again.
                Highscore.Init = true;
            }
        }

        /// <summary>
        /// Highscore name req.
        /// </summary>
        void Highscores_Name_Entry()
        {
            // With no keyboard request pending, New is reset each call. A score counts only if it
            // beats the last slot, which the descending sort keeps as the lowest.
            if (Highscore.Keyboard_Result == null)
            {
                Highscore.New = false;
                if (Highscore.Entered == false)
                {
                    if (Score > Highscore.Score[Highscore.Score.Length - 1].Score)
                    {
                        Highscore.Entered = true;
                        Highscore.New = true;
                    }
                }
            }

            // This branch runs on the call after a finished entry, once Keyboard_Result is null
            // again and New has been reset. It also runs after an overwrite, so the save is
            // requested once.
            if (Highscore.New == false)
            {
                if (Highscore.Entered == true)
                {
                    Highscore.Entered = false;
                    SaveGameRequested = 30;
                }
            }

            if (Highscore.New == true)
            {

                #region New Highscore
                if (Highscore.Keyboard_Result == null)
                {
                    // If opening the keyboard throws, Entered is cleared; the next call sees
                    // Entered false, marks the score again and retries the request.
                    try
                    {
                        // The suggested name is "Player " plus the pad number when no gamer is
                        // signed in on that pad, and the gamertag otherwise.
                        if (SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad] == null)
                            Highscore.Keyboard_Result = Guide.BeginShowKeyboardInput((PlayerIndex)Primary_Pad, "NEW HIGHSCORE!", "Enter Name", "Player " + Primary_Pad, null, null);
                        else
                            Highscore.Keyboard_Result = Guide.BeginShowKeyboardInput((PlayerIndex)Primary_Pad, "NEW HIGHSCORE!", "Enter Name", SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag, null, null);
                    }
                    catch
                    {
                        Highscore.Entered = false;
                    }
                }
                else
                {
                    if (Highscore.Keyboard_Result.IsCompleted == true)
                    {
                        // The request is ended only after IsCompleted, so this call does not block
                        // waiting for the keyboard.
                        string TempName = Guide.EndShowKeyboardInput(Highscore.Keyboard_Result);
                        //if player pressed cancel
                        if (TempName == null)
                        {
                            if (SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad] == null)
                                TempName = "Player " + Primary_Pad;
                            else
                                TempName = SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag;
                        }

                        //Limit name to the first 15 chars
                        if (TempName.Length > 15)
                            TempName = TempName.Remove(15, TempName.Length - 15);

                        // The new entry overwrites the lowest slot and the table is re-sorted. For
                        // 900, 500, 300 and a score of 600, the last slot becomes 600 and the sort
                        // gives 900, 600, 500.
                        if (Score > Highscore.Score[Highscore.Score.Length - 1].Score)
                        {
                            Highscore.Score[Highscore.Score.Length - 1].Name = TempName;
                            Highscore.Score[Highscore.Score.Length - 1].Score = Score;
                            Highscore.Score[Highscore.Score.Length - 1].Level = Stage;

                            //Sort from highest to lowest
                            List<score> Temp_Score = new List<score>();
                            for (int a = 0; a < Highscore.Score.Length; ++a)
                                Temp_Score.Add(Highscore.Score[a]);

                            Temp_Score.Sort(delegate(score s1, score s2)
                            {
                                // Comparing s2 against s1 sorts the scores from highest to lowest.
                                // List.Sort is not stable, so equal scores may swap places.
                                return s2.Score.CompareTo(s1.Score);
                            });

                            for (int a = 0; a < Highscore.Score.Length; a++)
                                Highscore.Score[a] = Temp_Score[a];
                        }

                        // Clearing the request lets the next call reset New and then reach the
                        // save request.
                        Highscore.Keyboard_Result = null;
                    }
                }
                #endregion

            }

            // This runs when no new highscore is being entered or when a save was just requested;
            // while the keyboard is open it is skipped.
            if (Highscore.New == false || SaveGameRequested == 30)
            {
                // The current music stops at once. The title cue is only fetched here and is not
                // played by this method.
                Music.Stop(AudioStopOptions.Immediate);

                Music = MySoundBank.GetCue("track0");

                FadeTo(state.Title);
            }
        }
    }
}
