/*
 * Draws one frame of a level through the shared spriteBatch, from the bottom layer up. The order
 * is floor cells, blood pools of dead hostiles, walls, borders, doors, windows, dead hostiles with
 * their wounds, then the Shrap, Person, Spray, roof, escaped-person and flash passes, and last the
 * HUD, reticle, gun flash, breach sprite and button prompt. The layout comes from the Grid colour
 * array, where a cell's red, green and blue channels pick its kind and texture index; Roof holds a
 * colour per cell that hides roofed areas. World layers sit at Building_Position plus cell index
 * times Grid_Size with Shake added, while the HUD is placed from the size of image_levels[Level,
 * 0]. Every call passes layer depth 0, so moving a block changes what it covers.
 */
using System;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;

namespace RAID
{
    /// <summary>
    /// This is the main type for your game.
    /// </summary>
    public partial class Game1 : Microsoft.Xna.Framework.Game
    {
        /// <summary>
        /// Reads Grid, Roof, Person, Windows, Flash, Door and the game flags, but draws only and
        /// changes none of them. Grid and Roof must have the same dimensions, because the roof pass
        /// indexes Roof with Grid's bounds. Person must hold at least two entries, since Person[0]
        /// and Person[1] are read without checks.
        /// </summary>
        private void Level_Draw()
        {
            //Floor
            for (int X = 0; X < Grid.GetLength(0); X++)
                for (int Y = 0; Y < Grid.GetLength(1); Y++)
                    if (Grid[X, Y].R == 255 && Grid[X, Y].G == 255 && Grid[X, Y].B != 255)
                        spriteBatch.Draw(image_floor[Grid[X, Y].B], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, Color.White);

            //Hostiles In Pool
            for (int i = 0; i < Person.Count; i++)
                if (Person[i].Active == true && Person[i].Type == person_type.Hostile && Roof[(int)Person[i].Grid.X, (int)Person[i].Grid.Y] == Color.White && Person[i].Dead == true)
                    spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Pool_Angle)) * Person[i].Pool_Distance + Shake, null, new Color(64, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), MathHelper.Lerp(0.0F, 1.0F, Person[i].Pool / Person[i].Pool_Max), SpriteEffects.None, 0.0F);

            //Walls
            for (int X = 0; X < Grid.GetLength(0); X++)
                for (int Y = 0; Y < Grid.GetLength(1); Y++)
                    if (Grid[X, Y].R == 0 && Grid[X, Y].G == 255)
                    {
                        //Wall
                        spriteBatch.Draw(image_wall[Wall], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, Color.White);
                        //Shadows
                        spriteBatch.Draw(image_wall[Wall], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, new Color(0, 0, 0, 128));
                    }
                    else if (Grid[X,Y] == new Color(255, 0, 128))
                    {
                        //Wall
                        spriteBatch.Draw(image_wall[Wall], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, Color.White);
                        //Shadows
                        spriteBatch.Draw(image_wall[Wall], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, new Color(0, 0, 0, 128));
                    }

            //Borders
            for (int X = 0; X < Grid.GetLength(0); X++)
                for (int Y = 0; Y < Grid.GetLength(1); Y++)
                    if (Grid[X, Y].R == 0 && Grid[X, Y].G == 0)
                        spriteBatch.Draw(image_wall[Grid[X, Y].B], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Center + Shake, null, Color.Black, 0.0F, new Vector2(image_wall[Grid[X, Y].B].Width / 2, image_wall[Grid[X, Y].B].Height / 2), 1.25F, SpriteEffects.None, 0.0F);

            //Walls
            for (int X = 0; X < Grid.GetLength(0); X++)
                for (int Y = 0; Y < Grid.GetLength(1); Y++)
                    if (Grid[X, Y] != new Color(255, 128, 0))
                    {
                        //Inline Hall Tile
                        if (Grid[X, Y].R == 0 && Grid[X, Y].G == 255 && Grid[X, Y].B != 255)
                        {
                            //Door
                            if (Grid[X, Y - 1] == Grid[X, Y])
                                spriteBatch.Draw(image_door, new Vector2(X * Grid_Size + Building_Position.X + (Grid_Size / 2), ((Y - 1) * Grid_Size + Building_Position.Y + (Y * Grid_Size + Building_Position.Y)) / 2F + (Grid_Size / 2)) + Shake, null, Color.White, MathHelper.ToRadians(90.0F), new Vector2(image_door.Width / 2, image_door.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                            // Each of these four checks looks at one neighbour of an inline hall
                            // cell. When that neighbour has exactly the same colour, a door is
                            // drawn centred on the shared edge. For a vertical pair the door is
                            // rotated 90 degrees. For example, with Grid_Size 32 and
                            // Building_Position at the origin, cells (2,3) and (2,2) put the door
                            // at x = 64 + 16 = 80 and y = (64 + 96) / 2 + 16 = 96.
                            if (Grid[X, Y + 1] == Grid[X, Y])
                                spriteBatch.Draw(image_door, new Vector2(X * Grid_Size + Building_Position.X + (Grid_Size / 2), ((Y + 1) * Grid_Size + Building_Position.Y + (Y * Grid_Size + Building_Position.Y)) / 2F + (Grid_Size / 2)) + Shake, null, Color.White, MathHelper.ToRadians(90.0F), new Vector2(image_door.Width / 2, image_door.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                            // A horizontal neighbour pair averages the two cells' X positions
                            // instead, and the door is left unrotated because the shared edge runs
                            // vertically.
                            if (Grid[X - 1, Y] == Grid[X, Y])
                                spriteBatch.Draw(image_door, new Vector2(((X - 1) * Grid_Size + Building_Position.X + (X * Grid_Size + Building_Position.X)) / 2F + (Grid_Size / 2), Y * Grid_Size + Building_Position.Y + (Grid_Size / 2)) + Shake, null, Color.White, 0.0F, new Vector2(image_door.Width / 2, image_door.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                            // Two matching cells each see the other as a neighbour, so both cells
                            // draw a door at the same midpoint. The result is two overlapping door
                            // sprites at one spot.
                            if (Grid[X + 1, Y] == Grid[X, Y])
                                spriteBatch.Draw(image_door, new Vector2(((X + 1) * Grid_Size + Building_Position.X + (X * Grid_Size + Building_Position.X)) / 2F + (Grid_Size / 2), Y * Grid_Size + Building_Position.Y + (Grid_Size / 2)) + Shake, null, Color.White, 0.0F, new Vector2(image_door.Width / 2, image_door.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                        }
                        //Wall
                        else if (Grid[X, Y].R == 0 && Grid[X, Y].G == 0)
                            spriteBatch.Draw(image_wall[Grid[X, Y].B], Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, Color.White);
                    }
                    else
                        spriteBatch.Draw(image_tile, Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size) + Shake, null, new Color(0, 0, 0, 128));

            //Windows
            for (int i = 0; i < Windows.Count; i++)
                if (Windows[i].Active == true)
                    if (Windows[i].Side_A.X == Windows[i].Side_B.X)
                    {
                        // When both sides of a window share an X, the window runs vertically and
                        // is rotated 90 degrees. Side_A.X against 640 decides which edge of the
                        // cell holds it. Below 640 it is inset half the window's height from the
                        // cell's left edge; otherwise it sits half that height in from the cell's
                        // right edge, at X + Grid_Size.
                        if (Windows[i].Side_A.X < 640)
                            spriteBatch.Draw(image_window, new Vector2(Windows[i].Side_A.X + image_window.Height / 2, (Windows[i].Side_A.Y + Windows[i].Side_B.Y) / 2F + Grid_Size / 2) + Shake, null, Color.White, MathHelper.ToRadians(90.0F), new Vector2(image_window.Width / 2, image_window.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                        else
                            spriteBatch.Draw(image_window, new Vector2(Windows[i].Side_A.X + Grid_Size - image_window.Height / 2, (Windows[i].Side_A.Y + Windows[i].Side_B.Y) / 2F + Grid_Size / 2) + Shake, null, Color.White, MathHelper.ToRadians(90.0F), new Vector2(image_window.Width / 2, image_window.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                    }
                    else
                    {
                        // Windows whose sides differ in X run horizontally and are drawn
                        // unrotated, centred between Side_A.X and Side_B.X. Side_A.Y against 360
                        // chooses between the cell's top edge and its bottom edge at Y +
                        // Grid_Size, with the same half-height inset.
                        if (Windows[i].Side_A.Y < 360)
                            spriteBatch.Draw(image_window, new Vector2((Windows[i].Side_A.X + Windows[i].Side_B.X) / 2F + Grid_Size / 2, Windows[i].Side_A.Y + image_window.Height / 2) + Shake, null, Color.White, 0.0F, new Vector2(image_window.Width / 2, image_window.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                        else
                            spriteBatch.Draw(image_window, new Vector2((Windows[i].Side_A.X + Windows[i].Side_B.X) / 2F + Grid_Size / 2, Windows[i].Side_A.Y + Grid_Size - image_window.Height / 2) + Shake, null, Color.White, 0.0F, new Vector2(image_window.Width / 2, image_window.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                    }

            //Dead Hostiles And Their Wounds
            for (int i = 0; i < Person.Count; i++)
                if (Person[i].Active == true && Person[i].Type == person_type.Hostile && Roof[(int)Person[i].Grid.X, (int)Person[i].Grid.Y] == Color.White && Person[i].Dead == true)
                {
                    // Frame 1 of a dead hostile gets a fresh random offset from
                    // MyMath.GetRandomInteger(-1, 1) on each axis every frame, so that frame
                    // jitters on screen. Every other frame is drawn steady at the body's position
                    // and rotation.
                    if (Person[i].Frame == 1)
                        spriteBatch.Draw(image_hostile[Person[i].Number, Person[i].Frame], Person[i].Position + Center + Shake + new Vector2(MyMath.GetRandomInteger(-1, 1), MyMath.GetRandomInteger(-1, 1)), null, Color.White, Person[i].Rotation, new Vector2(image_hostile[Person[i].Number, Person[i].Frame].Width / 2, image_hostile[Person[i].Number, Person[i].Frame].Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                    else
                        spriteBatch.Draw(image_hostile[Person[i].Number, Person[i].Frame], Person[i].Position + Center + Shake, null, Color.White, Person[i].Rotation, new Vector2(image_hostile[Person[i].Number, Person[i].Frame].Width / 2, image_hostile[Person[i].Number, Person[i].Frame].Height / 2), 1.0F, SpriteEffects.None, 0.0F);


                    // A hostile that was sniped, or one with Life_Max 1, shows one wound; any
                    // other dead hostile shows two. Each wound is placed at its Shot angle, taken
                    // relative to the body's Rotation, and its Shot distance. It has a blood splat
                    // whose scale grows from 0 to 0.2 with Pool / Pool_Max, so a ratio of 0.5
                    // gives 0.1, and a fixed darker bullet hole at scale 0.025 on top.
                    if (Person[i].Was_Sniped == true || Person[i].Life_Max == 1)
                    {
                        //Draw Shot 1 Blood
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot1_Angle)) * Person[i].Shot1_Distance + Shake, null, new Color(64, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), MathHelper.Lerp(0.0F, 0.2F, Person[i].Pool / Person[i].Pool_Max), SpriteEffects.None, 0.0F);

                        //Draw Shot 1 Bullethole
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot1_Angle)) * Person[i].Shot1_Distance + Shake, null, new Color(16, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), 0.025F, SpriteEffects.None, 0.0F);
                    }
                    else
                    {
                        //Draw Shot 1 Blood
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot1_Angle)) * Person[i].Shot1_Distance + Shake, null, new Color(64, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), MathHelper.Lerp(0.0F, 0.2F, Person[i].Pool / Person[i].Pool_Max), SpriteEffects.None, 0.0F);

                        //Draw Shot 2 Blood
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot2_Angle)) * Person[i].Shot2_Distance + Shake, null, new Color(64, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), MathHelper.Lerp(0.0F, 0.2F, Person[i].Pool / Person[i].Pool_Max), SpriteEffects.None, 0.0F);

                        //Draw Shot 1 Bullethole
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot1_Angle)) * Person[i].Shot1_Distance + Shake, null, new Color(16, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), 0.025F, SpriteEffects.None, 0.0F);

                        //Draw Shot 2 Bullethole
                        spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Shot2_Angle)) * Person[i].Shot2_Distance + Shake, null, new Color(16, 0, 0, 128), 0.0F, new Vector2(image_pool.Width / 2, image_pool.Height / 2), 0.025F, SpriteEffects.None, 0.0F);
                    }
                }

            //Shrap
            Shrap_Draw();
            //People
            if (Pause == false) Person_Draw();

            //Sprays
            Spray_Draw();

            //Houses
            for (int X = 0; X < Grid.GetLength(0); X++)
                for (int Y = 0; Y < Grid.GetLength(1); Y++)
                    if (Roof[X, Y] != Color.White)
                        spriteBatch.Draw(image_shingle, Building_Position + new Vector2(X * Grid_Size, Y * Grid_Size), Color.White);

            //People Far Away
            Escaped_Person_Draw();

            // Each Flash entry fills one image_tile at its Position. Its colour is lerped from
            // transparent to white by Counter / Counter_Max, so the overlay fades out as Counter
            // runs down to zero.
            foreach (var c in Flash)
                spriteBatch.Draw(image_tile, c.Position, Color.Lerp(Color.Transparent, Color.White, c.Counter / c.Counter_Max));

            //Tutorial Button
            if (Place_Sniper == true)
            {
                // While the sniper is being placed, the help image, the X button and the flashing
                // prompt show only when Show_Rules is false; otherwise this prompt area stays
                // empty.
                if (Show_Rules == false)
                {
                    // The HUD's right edge is 640 plus half the level's pixel width, which is
                    // image_levels[Level, 0].Width times Grid_Size. For example, a 20-cell-wide
                    // level with Grid_Size 32 gives 640 + 320 = 960, and the help image ends 5
                    // pixels left of that. The top edge is 360 minus half the level's pixel
                    // height.
                    spriteBatch.Draw(image_help_sniper, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_help_sniper.Width - 5, 360 - image_levels[Level, 0].Height * Grid_Size / 2), Color.White);

                    // The button icon is sized and centred using image_a's dimensions, even though
                    // image_x is the texture drawn. This keeps it in the same slot as the A icon
                    // in the other prompts, 5 pixels in from the right edge.
                    spriteBatch.Draw(image_x, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_a.Width / 2 - 5, (360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4) + image_a.Height / 2), null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                    // The prompt text is right-aligned against the icon. Its left X is the right
                    // edge minus 5, minus image_a.Width, minus 5, minus the measured width at the
                    // 0.8 draw scale. The colour is white while Flashing is below half of
                    // Flashing_Max and yellow for the rest of the cycle, which makes it blink.
                    if (Flashing < Flashing_Max / 2)
                        spriteBatch.DrawString(Font, "POSITION SNIPER", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("POSITION SNIPER").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.White, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                    else
                        spriteBatch.DrawString(Font, "POSITION SNIPER", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("POSITION SNIPER").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.Yellow, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                }
            }
            else if (Door.Count == 0)
            {
                // When no doors remain, the level counts as cleared here. The A icon and the
                // "LEVEL CLEARED" text use the same right-aligned layout and white/yellow blink as
                // the sniper prompt.
                spriteBatch.Draw(image_a, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_a.Width / 2 - 5, (360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4) + image_a.Height / 2), null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                // The white/yellow switch uses the same half-cycle test on Flashing, so every
                // flashing prompt blinks in step.
                if (Flashing < Flashing_Max / 2)
                    spriteBatch.DrawString(Font, "LEVEL CLEARED", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("LEVEL CLEARED").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.White, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                else
                    spriteBatch.DrawString(Font, "LEVEL CLEARED", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("LEVEL CLEARED").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.Yellow, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
            }
            else
            {
                // Before the breach, and while the rules are hidden, this shows either the start
                // prompt or the timer. Once breached, the branches below choose between the lose
                // prompts and the timer.
                if (Breached == false && Show_Rules == false)
                {
                    // "BREACH DOOR" shows only until Start_Timer is set. After that, Draw_Time
                    // takes its place in the same area.
                    if (Start_Timer == false)
                    {
                        //Start Level
                        spriteBatch.Draw(image_a, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_a.Width / 2 - 5, ( 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4) + image_a.Height / 2), null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                        // The blink and the right-aligned text layout match the other prompts: the
                        // text's width at the 0.8 scale is subtracted from the icon's left side.
                        if (Flashing < Flashing_Max / 2)
                            spriteBatch.DrawString(Font, "BREACH DOOR", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("BREACH DOOR").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.White, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                        else
                            spriteBatch.DrawString(Font, "BREACH DOOR", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("BREACH DOOR").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.Yellow, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                    }
                    else
                        //Timer
                        Draw_Time();

                    // An A icon is drawn centred on the currently selected door to show which one
                    // will be breached. This requires Selected_Door to be a valid index into Door.
                    if (Door.Count > 0) spriteBatch.Draw(image_a, Door[Selected_Door].Center, null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                }
                else if (Lose == true)
                {
                    // For the first 120 counts of Lose_Counter, the lose prompt shows. Past that
                    // point the area switches back to the timer.
                    if (Lose_Counter <= 120)
                    {
                        // With continues left, the X prompt offers a continue. With none left, it
                        // reads "GAME OVER" instead.
                        if (Continues > 0)
                        {
                            // The X icon takes the same slot as the A icon in the other prompts,
                            // since its position and origin come from image_a's size.
                            spriteBatch.Draw(image_x, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_a.Width / 2 - 5, (360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4) + image_a.Height / 2), null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                            // The continue text embeds the remaining count, for example "Continue
                            // (2 left)". It is measured and drawn at scale 0.85, with its top one
                            // pixel higher than the other prompts, so the longer string still
                            // lines up with the icon.
                            if (Flashing < Flashing_Max / 2)
                                spriteBatch.DrawString(Font, "Continue (" + Continues + " left)", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("Continue (" + Continues + " left)").X * 0.85F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 2), Color.White, 0.0F, Vector2.Zero, 0.85F, SpriteEffects.None, 0.0F);
                            else
                                spriteBatch.DrawString(Font, "Continue (" + Continues + " left)", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("Continue (" + Continues + " left)").X * 0.85F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 2), Color.Yellow, 0.0F, Vector2.Zero, 0.85F, SpriteEffects.None, 0.0F);

                        }
                        else
                        {
                            // Same X icon slot as the continue prompt; only the text beside it
                            // changes.
                            spriteBatch.Draw(image_x, new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - image_a.Width / 2 - 5, (360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4) + image_a.Height / 2), null, Color.White, 0.0F, new Vector2(image_a.Width / 2, image_a.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                            // "GAME OVER" goes back to the common 0.8 scale and offsets, and
                            // blinks like the other prompts.
                            if (Flashing < Flashing_Max / 2)
                                spriteBatch.DrawString(Font, "GAME OVER", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("GAME OVER").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.White, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                            else
                                spriteBatch.DrawString(Font, "GAME OVER", new Vector2((640 + image_levels[Level, 0].Width * Grid_Size / 2) - 5 - image_a.Width - 5 - Font.MeasureString("GAME OVER").X * 0.8F, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 1), Color.Yellow, 0.0F, Vector2.Zero, 0.8F, SpriteEffects.None, 0.0F);
                        }
                    }
                        //Timer
                    else Draw_Time();
                }
                else
                    //Timer
                    Draw_Time();
            }

            //If Lose End Level
            if (Lose == true)
            {
                // The centred title above the level shows the reason for losing during the same
                // first 120 counts of Lose_Counter. After that it reverts to the level number.
                // Each title is centred on x 640 by setting its origin to half its measured width.
                if (Lose_Counter <= 120)
                {
                    // A HostageKilled game over reads "BYSTANDER SHOT"; every other lose type
                    // reads "YOU DIED". Both are red at scale 0.9.
                    if (Type_Of_GameOver == type_of_gameover.HostageKilled)
                        spriteBatch.DrawString(Font, "BYSTANDER SHOT", new Vector2(640, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 3), Color.Red, 0.0F, new Vector2(Font.MeasureString("BYSTANDER SHOT").X / 2, 0), 0.9F, SpriteEffects.None, 0.0F);
                    else
                        spriteBatch.DrawString(Font, "YOU DIED", new Vector2(640, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 3), Color.Red, 0.0F, new Vector2(Font.MeasureString("YOU DIED").X / 2, 0), 0.9F, SpriteEffects.None, 0.0F);
                }
                else spriteBatch.DrawString(Font, "LEVEL " + (Stage + 1).ToString(), new Vector2(640, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), Color.White, 0.0F, new Vector2(Font.MeasureString("LEVEL " + (Stage + 1).ToString()).X / 2, 0), 1.0F, SpriteEffects.None, 0.0F);
            }
            //Level
            else spriteBatch.DrawString(Font, "LEVEL " + (Stage + 1).ToString(), new Vector2(640, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), Color.White, 0.0F, new Vector2(Font.MeasureString("LEVEL " + (Stage + 1).ToString()).X / 2, 0), 1.0F, SpriteEffects.None, 0.0F);

            //Score And Life
            if (Door.Count == 0 || Lose == true)
                spriteBatch.DrawString(Font, "SCORE " + (Score).ToString(), new Vector2(640 - image_levels[Level, 0].Width * Grid_Size / 2, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), Color.White, 0.0F, Vector2.Zero, 1.0F, SpriteEffects.None, 0.0F);
            else
            {
                // While doors remain and the player has not lost, the top-left shows LIFE with
                // icons. Once the level is cleared or lost, the SCORE text takes that spot. The
                // label starts 5 pixels in from the level's left edge, which is 640 minus half its
                // pixel width.
                spriteBatch.DrawString(Font, "LIFE", new Vector2(640 - image_levels[Level, 0].Width * Grid_Size / 2 + 5, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), Color.White, 0.0F, Vector2.Zero, 1.0F, SpriteEffects.None, 0.0F);

                // One life icon is drawn per point of Life, starting 60 pixels right of the label
                // and spaced 25 pixels apart. For example, Life 3 places icons at offsets 65, 90
                // and 115 from the level's left edge. Life 0 or less draws none.
                for (int i = 0; i < Life ; i++)
                    spriteBatch.Draw(image_life_big, new Vector2(640 - image_levels[Level, 0].Width * Grid_Size / 2 + 5 + 60 + (i * 25), 360 - image_levels[Level, 0].Height * Grid_Size / 2 + 1), Color.White);
            }

            //Reticle
            if (Lose == false || (Type_Of_GameOver == type_of_gameover.HostageKilled || Lose_Counter > 120))
            {
                //Gun Recoil
                if (Person[0].Recoil > 0)
                    spriteBatch.Draw(image_clear[Person[0].Frame], Person[0].Position, null, Color.White, Person[0].Rotation, new Vector2(image_clear[Person[0].Frame].Width / 2, image_clear[Person[0].Frame].Height / 2 - 5), 1.0F, SpriteEffects.None, 0.0F);
                else
                    spriteBatch.Draw(image_clear[Person[0].Frame], Person[0].Position, null, Color.White, Person[0].Rotation, new Vector2(image_clear[Person[0].Frame].Width / 2, image_clear[Person[0].Frame].Height / 2), 1.0F, SpriteEffects.None, 0.0F);
            }

            //Gun Flash
            if (Person[0].Flash > 0) spriteBatch.Draw(image_flash, Person[0].Position + MyMath.GetVector(Person[0].Rotation) * 75, null, new Color((byte)(255),(byte)(255), (byte)(255), (byte)(MathHelper.Lerp(0.0F, 255.0F, Person[0].Flash / Person[0].Flash_Max))), Person[0].Flash_Rotation, new Vector2(image_flash.Width / 2, image_flash.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

            //Miss
            if (Lose == false && Person[0].Time < Person[0].Time_Max) spriteBatch.Draw(image_miss2, Person[0].Position + new Vector2(MyMath.GetRandomInteger( -1,1), MyMath.GetRandomInteger(-1, 1)), null, Color.White, 0.0F, new Vector2(image_miss.Width / 2, image_miss.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

            //Breach
            spriteBatch.Draw(image_breach[Person[1].Frame], Person[1].Position, null, Color.White, Person[1].Rotation, new Vector2(image_breach[Person[1].Frame].Width / 2, image_breach[Person[1].Frame].Height / 2), 1.0F, SpriteEffects.None, 0.0F);

            //Monitor Hostiles
            if (Lose == false && Pause == false && Breach_Stage > 0 && Sniper_Targets.Count == 0)
                if (Button.Active == true)
                {
                    // The monitor marker is placed around Button.Position. Its direction comes
                    // from MyMath.GetAngle of MyMath.PointTo between the button and Person[0],
                    // plus the targeted person's Button_Angle converted from degrees, and its
                    // offset is that person's Button_Distance. While Person[0].Time is below
                    // Time_Max, a miss marker takes the button's place.
                    if (Person[0].Time < Person[0].Time_Max)
                        spriteBatch.Draw(image_miss, Button.Position + MyMath.GetVector(MyMath.GetAngle(MyMath.PointTo(Button.Position, Person[0].Position)) + MathHelper.ToRadians(Person[Button.Person].Button_Angle)) * Person[Button.Person].Button_Distance, null, Color.White, 0.0F, new Vector2(image_miss.Width / 2, image_miss.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                    else if (Target == Button.Person)
                    {
                        // Button.Button picks which button texture is shown. It uses the same
                        // orbiting position as the miss marker, so either one appears at one spot.
                        spriteBatch.Draw(image_buttons[Button.Button], Button.Position + MyMath.GetVector(MyMath.GetAngle(MyMath.PointTo(Button.Position, Person[0].Position)) + MathHelper.ToRadians(Person[Button.Person].Button_Angle)) * Person[Button.Person].Button_Distance, null, Color.White, 0.0F, new Vector2(image_buttons[Button.Button].Width / 2, image_buttons[Button.Button].Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                        // The overlay's alpha follows Button.Flash / Button.Flash_Max, so it fades
                        // from fully visible to transparent as Flash counts down.
                        if (Button.Flash > 0)
                            spriteBatch.Draw(image_button_flash, Button.Position + MyMath.GetVector(MyMath.GetAngle(MyMath.PointTo(Button.Position, Person[0].Position)) + MathHelper.ToRadians(Person[Button.Person].Button_Angle)) * Person[Button.Person].Button_Distance, null, Color.Lerp(Color.Transparent, Color.White, Button.Flash / Button.Flash_Max), 0.0F, new Vector2(image_button_flash.Width / 2, image_button_flash.Height / 2), 1.0F, SpriteEffects.None, 0.0F);

                        // A tick drawn on top of the button turns through one full rotation as the
                        // targeted person's Time goes from 0 to Time_Max.
                        if (Target == Button.Person)
                        {
                            // The (float) cast keeps the Time / Time_Max ratio fractional; for
                            // example, Time 15 of Time_Max 60 gives 90 degrees. The tick is red
                            // when the person's Life is exactly 2 and white for any other value.
                            if (Person[Button.Person].Life == 2)
                                spriteBatch.Draw(image_tick, Button.Position + MyMath.GetVector(MyMath.GetAngle(MyMath.PointTo(Button.Position, Person[0].Position)) + MathHelper.ToRadians(Person[Button.Person].Button_Angle)) * Person[Button.Person].Button_Distance, null, Color.Red, MathHelper.ToRadians(MathHelper.Lerp(0.0F, 360.0F, (float)Person[Button.Person].Time / Person[Button.Person].Time_Max)), new Vector2(image_tick.Width / 2, image_tick.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                            else
                                spriteBatch.Draw(image_tick, Button.Position + MyMath.GetVector(MyMath.GetAngle(MyMath.PointTo(Button.Position, Person[0].Position)) + MathHelper.ToRadians(Person[Button.Person].Button_Angle)) * Person[Button.Person].Button_Distance, null, Color.White, MathHelper.ToRadians(MathHelper.Lerp(0.0F, 360.0F, (float)Person[Button.Person].Time / Person[Button.Person].Time_Max)), new Vector2(image_tick.Width / 2, image_tick.Height / 2), 1.0F, SpriteEffects.None, 0.0F);
                        }
                    }
                }

            // Target_Person_Draw runs last, so whatever it draws sits above the roofs, HUD and
            // prompts. Like Person_Draw, it is skipped while paused.
            if (Pause == false) Target_Person_Draw();
        }
    }
}
