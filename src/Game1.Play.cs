/*
 * Drives a raid stage on a colour-coded building map. Door and window cells are read from the Grid
 * pixels, the first two Person entries are posted beside the selected door, and roof cells
 * carrying that door's number are turned white to reveal the room. People standing under white
 * roof then become button-prompt targets. Grid, Roof, Door, Selected_Door, Person, Button and
 * Target are shared by the methods here. Find_Doors must fill Door before Place_Swat, Clear_Roof
 * or Find_Swat_Target_Rotation index Door[Selected_Door], and New_Door runs that rescan and then
 * the placement. Shots pass through Shoot_Target, Hostile_Killed and Assign_Buttons, while
 * Shrap_Move, Shrap_Draw and Person_Draw animate and render the results.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Media;
using Microsoft.Xna.Framework.Storage;

using System.Xml.Schema;
using System.Xml.Serialization;

namespace RAID
{
    /// <summary>
    /// This is the main type for your game
    /// </summary>
    public partial class Game1 : Microsoft.Xna.Framework.Game
    {
        /// <summary>
        /// Rebuilds Door by pairing each door-coloured Grid cell with one neighbour, and the blue
        /// channel of the first cell becomes the door number. It then sets Front_Door if this is
        /// the first placement and selects door 0. When no door is left it stops the timer and adds
        /// the time bonus to Score_Target.
        /// </summary>
        private void Find_Doors()
        {
            // Marks partner cells that are already taken. With door cells at (3,5) and (3,6), the
            // scan reaches (3,5) first, takes (3,6) as its partner and flags it, so (3,6) is
            // skipped later and one door is added, not two.
            bool[,] used = new bool[Grid.GetLength(0), Grid.GetLength(1)];

            Door = new List<door>();

            for (int x = 0; x < Grid.GetLength(0); x++)
            {
                for (int y = 0; y < Grid.GetLength(1); y++)
                {
                    // A door cell has red 0 and green 255 and sits under white, revealed roof.
                    // Blue 255 is excluded because Clear_Roof repaints finished doors Cyan, which
                    // is (0, 255, 255), so they drop out of later scans.
                    if (Grid[x, y].R == 0 && Grid[x, y].G == 255 && Grid[x, y].B != 255 && Roof[x, y] == Color.White && used[x, y] == false)
                    {
                        //Side A
                        Vector2 P1 = Building_Position + new Vector2(x * Grid_Size, y * Grid_Size);
                        // The partner is searched above, below, left, then right, matching on red
                        // and green only. If none of the first three match, the cell to the right
                        // is used without a colour test.
                        Vector2 P2;

                        //Side B
                        if (Grid[x, y - 1].R == 0 && Grid[x, y - 1].G == 255)
                        {
                            P2 = Building_Position + new Vector2(x * Grid_Size, (y - 1) * Grid_Size);
                            used[x, y - 1] = true;
                        }
                        else if (Grid[x, y + 1].R == 0 && Grid[x, y + 1].G == 255)
                        {
                            P2 = Building_Position + new Vector2(x * Grid_Size, (y + 1) * Grid_Size);
                            used[x, y + 1] = true;
                        }
                        else if (Grid[x - 1, y].R == 0 && Grid[x - 1, y].G == 255)
                        {
                            P2 = Building_Position + new Vector2((x - 1) * Grid_Size, y * Grid_Size);
                            used[x - 1, y] = true;
                        }
                        else
                        {
                            P2 = Building_Position + new Vector2((x + 1) * Grid_Size, y * Grid_Size);
                            used[x + 1, y] = true;
                        }

                        //Door 1
                        Door.Add(new door(P1, P2, Grid[x, y].B));
                    }
                }
            }

            // While First_Door is set, Front_Door becomes the midpoint of Door[0]. Equal X means
            // the two cells are stacked, so Y is averaged: sides at (100, 200) and (100, 216) give
            // (100, 208).
            if (First_Door)
            {
                //Find the door that is nearest to the front of the building // Both X and Y cannot be the same!
                if(Door[0].Side_A.X == Door[0].Side_B.X)
                    Front_Door = new Vector2(Door[0].Side_A.X, (Door[0].Side_A.Y + Door[0].Side_B.Y) / 2);
                else
                    Front_Door = new Vector2((Door[0].Side_A.X + Door[0].Side_B.X) / 2, Door[0].Side_A.Y);
            }

            Selected_Door = 0; //Always select the first door

            // An empty list means every door is done. Timer / 60 is taken as whole seconds, and
            // the bonus is what remains of 60: Timer 1800 gives 60 - 30 = 30 points, while Timer
            // 4200 gives -10, which is clamped to 0.
            if (Door.Count == 0)
            {
                Score_Inc = 1;
                Start_Timer = false;

                //We have finished the stage!
                int time = 60 - (int)(Timer / 60);
                time = MathHelper.Clamp(time, 0, 60);

                Score_Target += time; //Calculate time and add to score

                // The running score is capped at 999999 after the bonus is added.
                if (Score_Target > 999999)
                    Score_Target = 999999;
            }
        }

        /// <summary>
        /// Runs the same pairing scan as Find_Doors, for window cells of colour (255, 0, 128),
        /// filling Windows with door objects whose number is always 128. It does not check the
        /// roof, and its First_Door block reads Door[0], so Door must already hold an entry when
        /// First_Door is set.
        /// </summary>
        private void Find_Windows()
        {
            bool[,] used = new bool[Grid.GetLength(0), Grid.GetLength(1)];

            Windows = new List<door>();

            for (int x = 0; x < Grid.GetLength(0); x++)
            {
                for (int y = 0; y < Grid.GetLength(1); y++)
                {
                    if (Grid[x, y].R == 255 && Grid[x, y].G == 0 && Grid[x, y].B == 128 && used[x, y] == false)
                    {
                        //Side A
                        Vector2 P1 = Building_Position + new Vector2(x * Grid_Size, y * Grid_Size);
                        // Partners here are tested with whole-colour equality, which also compares
                        // alpha, unlike the red-and-green test used for doors. The right-hand cell
                        // is again the fallback.
                        Vector2 P2;

                        //Side B
                        if (Grid[x, y - 1] == new Color(255, 0, 128))
                        {
                            P2 = Building_Position + new Vector2(x * Grid_Size, (y - 1) * Grid_Size);
                            used[x, y - 1] = true;
                        }
                        else if (Grid[x, y + 1] == new Color(255, 0, 128))
                        {
                            P2 = Building_Position + new Vector2(x * Grid_Size, (y + 1) * Grid_Size);
                            used[x, y + 1] = true;
                        }
                        else if (Grid[x - 1, y] == new Color(255, 0, 128))
                        {
                            P2 = Building_Position + new Vector2((x - 1) * Grid_Size, y * Grid_Size);
                            used[x - 1, y] = true;
                        }
                        else
                        {
                            P2 = Building_Position + new Vector2((x + 1) * Grid_Size, y * Grid_Size);
                            used[x + 1, y] = true;
                        }

                        //Window 1
                        Windows.Add(new door(P1, P2, Grid[x, y].B));
                    }
                }
            }

            if (First_Door)
            {
                //Find the door that is nearest to the front of the building // Both X and Y cannot be the same!
                if (Door[0].Side_A.X == Door[0].Side_B.X)
                    Front_Door = new Vector2(Door[0].Side_A.X, (Door[0].Side_A.Y + Door[0].Side_B.Y) / 2);
                else
                    Front_Door = new Vector2((Door[0].Side_A.X + Door[0].Side_B.X) / 2, Door[0].Side_A.Y);
            }

            // Resets the selection the same way Find_Doors does, so calling this after Find_Doors
            // still leaves door 0 selected.
            Selected_Door = 0; //Always select the first door
        }

        /// <summary>
        /// Sets target positions for the first two Person entries beside the selected door, on the
        /// side whose neighbouring roof cell is white. Offsets are in Grid_Size steps from Side_A's
        /// cell. With Building_Position (0, 0), Grid_Size 16 and Side_A in cell (10, 4), the
        /// tile-to-left case gives Person[0] (152, 104) and Person[1] (152, 56).
        /// </summary>
        private void Place_Swat()
        {
            Vector2 Swat_Grid;

            if (Door[Selected_Door].Side_A.X == Door[Selected_Door].Side_B.X)
            {
                //Door is horizontal
                Swat_Grid = Screen_To_Grid(Door[Selected_Door].Side_A);

                // For a horizontal door the cell left of Side_A decides the side. For a vertical
                // door, further down, the cell above it decides.
                if (Roof[(int)Swat_Grid.X - 1, (int)Swat_Grid.Y] == Color.White)
                {
                    //Tile to left
                    Person[0].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X - Grid_Size / 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y + Grid_Size / 2 + Grid_Size * 2);

                    Person[1].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X - Grid_Size / 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y - Grid_Size / 2);
                }
                else
                {
                    //Tile to right
                    Person[0].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X + Grid_Size / 2 + Grid_Size,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y + Grid_Size / 2 - Grid_Size);

                    Person[1].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X + Grid_Size / 2 + Grid_Size,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y + Grid_Size / 2 + Grid_Size * 2);
                }
            }
            else
            {
                //Door is Vertical
                Swat_Grid = Screen_To_Grid(Door[Selected_Door].Side_A);

                if (Roof[(int)Swat_Grid.X, (int)Swat_Grid.Y - 1] == Color.White)
                {
                    //Tile up
                    Person[0].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X - Grid_Size / 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y - Grid_Size / 2);

                    Person[1].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X + Grid_Size / 2 + Grid_Size * 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y - Grid_Size / 2);
                }
                else
                {
                    //Tile down
                    Person[0].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X + Grid_Size / 2 + Grid_Size * 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y + Grid_Size / 2 + Grid_Size);

                    Person[1].Target_Position = new Vector2(Swat_Grid.X * Grid_Size + Building_Position.X - Grid_Size / 2,
                                                            Swat_Grid.Y * Grid_Size + Building_Position.Y + Grid_Size / 2 + Grid_Size);
                }
            }

            // Only the first placement puts the pair straight onto their targets; later doors
            // change only Target_Position. Clearing First_Door here also stops Find_Doors and
            // Find_Windows from updating Front_Door again.
            if (First_Door)
            {
                First_Door = false;

                Person[0].Position = Person[0].Target_Position;
                Person[1].Position = Person[1].Target_Position;
            }

            // Facing is chosen from the same selected door and its neighbouring roof cells.
            Find_Swat_Target_Rotation();
        }

        /// <summary>
        /// Reveals the room behind the selected door. Each Roof cell of colour (0, 255, door
        /// number) turns white and spawns a flash at that cell's top-left screen corner. Each Grid
        /// cell of that colour turns Cyan, so Find_Doors no longer treats it as a door. Flash is
        /// replaced on each call, not appended to.
        /// </summary>
        private void Clear_Roof()
        {
            Flash = new List<flash>();

            for (int x = 0; x < Grid.GetLength(0); x++)
            {
                for (int y = 0; y < Grid.GetLength(1); y++)
                {
                    if (Roof[x, y] == new Color(0, 255, (byte)Door[Selected_Door].Number))
                    {
                        Roof[x, y] = Color.White;
                        Flash.Add(new flash(Grid_To_Screen(new Vector2(x, y))));
                    }

                    if (Grid[x, y] == new Color(0, 255, (byte)Door[Selected_Door].Number))
                        Grid[x, y] = Color.Cyan;
                }
            }
        }

        /// <summary>
        /// Picks one prompt target from Person entries at index 2 and up that are active, alive and
        /// under white roof. Each match overwrites Button and Target, so the last qualifying index
        /// wins: with matches at 3 and 7, Target ends as 7. Each match also stores the same button
        /// value in its Person entry.
        /// </summary>
        private void Assign_Buttons(bool is_breach)
        {
            Button.Active = false;

            // One random button is drawn for this round from MyMath.GetRandomInteger(0, 3) and
            // shared by every match below.
            Button.Button = MyMath.GetRandomInteger(0, 3);

            // Assumed true until a visible target is found.
            No_Targets = true;

            for (int i = 2; i < Person.Count; i++)
            {
                if (Person[i].Active && Person[i].Dead == false)
                {
                    Vector2 Person_Grid = Screen_To_Grid(Person[i].Position);
                    
                    if (Roof[(int)Person_Grid.X, (int)Person_Grid.Y] == Color.White)
                    {
                        Button.Active = true;

                        Button.Type = Person[i].Type;

                        Button.Target_Position = Person[i].Position + Center;
                        // On a breach the prompt snaps onto the target. Otherwise only its target
                        // moves, and Play_Nav glides it there.
                        if (is_breach)
                            Button.Position = Button.Target_Position;
                        
                        Button.Person = i;

                        Button.Flash = 0;

                        Person[i].Button = Button.Button;
                        Target = i;

                        No_Targets = false;
                    }
                }
            }

            // With nobody to shoot, SWAT_Wait is refilled to SWAT_Wait_Max.
            if (No_Targets)
                SWAT_Wait = SWAT_Wait_Max;

        }

        private void Hostile_Killed(int target)
        {
            // A drug pickup drops only when the hostile was shot before its timer ran out, and not
            // after it has fired its gun. The amount falls off linearly with elapsed time: Time =
            // Time_Max / 2 gives Lerp(4, 0, 0.5) = 2.
            if(Person[target].Time < Person[target].Time_Max && Person[target].Shot_Gun == false)
                Drug.Add(new drug(Person[target].Position + Center + MyMath.GetVector(Person[target].Rotation + MathHelper.ToRadians(Person[target].Spray_Angle)) * Person[target].Spray_Distance, 
                                  new Vector2(480, 360 - image_levels[Level, 0].Height * Grid_Size / 2 + image_drug[0].Height / 2 + Grid_Size / 2), 
                                  (int)MathHelper.Lerp(4, 0, (float)Person[target].Time / Person[target].Time_Max)
                                  ));

            // Setting Dead excludes this person from later Assign_Buttons and Find_Sniper_Targets
            // scans.
            Person[target].Dead = true;

            // Rotation is taken from PointTo toward Person[0], and Direction is the negation of
            // the unit vector for that rotation.
            Person[target].Rotation = MyMath.GetAngle(MyMath.PointTo(Person[target].Position, Person[0].Position));
            Person[target].Direction = -MyMath.GetVector(Person[target].Rotation);

            Person[target].Counter = Person[target].Anim_Speed; //Reset Animation

            // Fifty blood particles start at the spray point. Each heads along the PointTo angle
            // turned by 180 degrees plus a MyMath.Lerp(-45, 45) spread, with speed scaled by
            // MyMath.Lerp(1, 40).
            for (int i = 0; i < 50; i++)
            {
                Vector2 v = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Person[0].Position + Center, Person[target].Position))) + 180 + MyMath.Lerp(-45, 45)));
                Shrap.Add(new shrap(image_blood, Person[target].Position + Center + MyMath.GetVector(Person[target].Rotation + MathHelper.ToRadians(Person[target].Spray_Angle)) * Person[target].Spray_Distance, v * MyMath.Lerp(1, 40), new Color(128, 0, 0)));
            }

            // The spray point uses the same offset from the body, by Spray_Angle and
            // Spray_Distance, as the drug and the blood above.
            Vector2 Spray_Target = Person[target].Position + Center + MyMath.GetVector(Person[target].Rotation + MathHelper.ToRadians(Person[target].Spray_Angle)) * Person[target].Spray_Distance;
            Spray.Add(new spray(Spray_Target, MyMath.GetAngle(MyMath.PointTo(Spray_Target, Person[0].Position))));

            // Runs after Dead is set, so the killed person no longer qualifies and the prompt
            // moves to another visible target without snapping.
            Assign_Buttons(false);

            // When GetRandomInteger(0, 3) returns 0, a voice line plays whose cue name ends in a
            // second random number.
            if (MyMath.GetRandomInteger(0, 3) == 0)
                MySoundBank.PlayCue("Raid_ShotCriminals0" + MyMath.GetRandomInteger(1, 5));

            Hostile_Shot++;
        }

        private void New_Door()
        {
            Breached = false; //Unfreeze

            // Find_Doors also awards the time bonus when it finds no doors, so that happens before
            // the stage-49 check below.
            Find_Doors();

            if (Door.Count > 0)
                Place_Swat();
            else
            {
                // Clearing stage 49 unlocks hardcore once. The save request value is a countdown
                // of frames before the save.
                if (Stage == 49)
                    if (Hardcore_Unlocked == false)
                    {
                        Hardcore_Unlocked = true;
                        SaveGameRequested = 30;
                    }
            }
        }

        private void Shoot_Target()
        {
            // Runs before Life is reduced, so the shot person still counts as a candidate and the
            // round gets a fresh random button.
            Assign_Buttons(false);

            Person[Target].Life--;
            if (Person[Target].Life <= 0)
            {
                Hostile_Killed(Target);
                MySoundBank.PlayCue("hit" + MyMath.GetRandomInteger(0, 3));
            }

            // Time is reset after Hostile_Killed, which reads the old Time to size the drug drop.
            // With Life 2, the first shot leaves 1 and resets Time, and the second reaches 0 and
            // kills.
            Person[Target].Time = 0;
        }

        private void Shoot_Hostile()
        {
            // Ten blood particles fly from the Button.Person position. Assign_Buttons sets
            // Button.Person and Target together, so this is the person Shoot_Target hits.
            for (int i = 0; i < 10; i++)
            {
                Vector2 v = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Person[0].Position, Person[Button.Person].Position))) + MyMath.Lerp(-45, 45)));
                Shrap.Add(new shrap(image_blood, Person[Button.Person].Position + Center, v * MyMath.Lerp(1, 40), new Color(128, 0, 0)));
            }

            Shoot_Target();

            // Starts the SWAT muzzle flash at a random whole-degree angle, and starts the prompt's
            // own flash.
            Person[0].Flash = Person[0].Flash_Max;
            Person[0].Flash_Rotation = MathHelper.ToRadians(MyMath.GetRandomInteger(0, 359));

            Button.Flash = Button.Flash_Max;
        }

        /// <summary>
        /// Shooting an innocent ends the run: blood and muzzle flash appear as for a hostile, then
        /// the lose state begins.
        /// </summary>
        private void Shoot_Bystander()
        {
            for (int i = 0; i < 10; i++)
            {
                Vector2 v = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Person[0].Position, Person[Button.Person].Position))) + MyMath.Lerp(-45, 45)));
                Shrap.Add(new shrap(image_blood, Person[Button.Person].Position + Center, v * MyMath.Lerp(1, 40), new Color(128, 0, 0)));
            }

            Person[0].Flash = Person[0].Flash_Max;
            Person[0].Flash_Rotation = MathHelper.ToRadians(MyMath.GetRandomInteger(0, 359));
            
            Person[Button.Person].Bystander_Killed = true;

            Init_Lose();
            // Set after Init_Lose, which does not touch this field.
            Type_Of_GameOver = type_of_gameover.HostageKilled;

            // The playing radio cue is cut at once and replaced by a new cue that is played
            // immediately.
            Radio.Stop(AudioStopOptions.Immediate);
            Radio = MySoundBank.GetCue("suspect_down");
            Radio.Play();
        }

        /// <summary>
        /// Formats Timer as MM:SS, treating Timer / 3600 as minutes. The whole part gives minutes
        /// and the fraction times 60 gives seconds: Timer 5430 gives 1.508, so 1 minute and 30
        /// seconds, drawn as 01:30.
        /// </summary>
        private void Draw_Time()
        {
            int minutes = (int)(Timer / 60 / 60);
            int seconds = (int)(((Timer / 60 / 60) - minutes) * 60);

            string text = "";

            // Single digits get a leading zero so both fields stay two characters wide.
            if (minutes < 10)
                text += "0";
            text += minutes + ":";

            if (seconds < 10)
                text += "0";
            text += seconds;

            // The text is right-aligned 5 pixels inside the right edge of the level image centred
            // on x 640, using the measured text width.
            spriteBatch.DrawString(Font, text, new Vector2(640 + image_levels[Level, 0].Width * Grid_Size / 2 - Font.MeasureString(text).X - 5, 360 - image_levels[Level, 0].Height * Grid_Size / 2 - 4), Color.White);
        }

        /// <summary>
        /// Enters the lose state. It flags Lose, refills the Lose_Counter that Person_Draw reads
        /// for the bystander death sequence, stops the timer and switches the music.
        /// </summary>
        private void Init_Lose()
        {
            Lose = true;
            Lose_Counter = Lose_Counter_Max;

            Start_Timer = false;

            Music.Stop(AudioStopOptions.Immediate);
            // GetCue only fetches the new music cue; it is not started here.
            Music = MySoundBank.GetCue("track0");

            MySoundBank.PlayCue("boo");
        }

        /// <summary>
        /// Sets both SWAT facings, in radians, from the roof beside Side_A of the selected door. A
        /// horizontal door gives -90 degrees when the cell to the left is not white, and 90
        /// otherwise. A vertical door checks the cell below Side_A and gives 180 when it is not
        /// white, and 0 otherwise.
        /// </summary>
        private void Find_Swat_Target_Rotation()
        {
            Vector2 SwatGrid = Screen_To_Grid(Door[Selected_Door].Side_A);

            if (Door[Selected_Door].Side_A.X == Door[Selected_Door].Side_B.X)
            {
                //Door is horizontal
                if (Roof[(int)SwatGrid.X - 1, (int)SwatGrid.Y] != Color.White)
                {
                    Person[0].Target_Rotation = MathHelper.ToRadians(-90);
                    Person[1].Target_Rotation = MathHelper.ToRadians(-90);
                }
                else
                {
                    Person[0].Target_Rotation = MathHelper.ToRadians(90);
                    Person[1].Target_Rotation = MathHelper.ToRadians(90);
                }
            }
            else
            {
                //Door is Vertical
                if (Roof[(int)SwatGrid.X, (int)SwatGrid.Y + 1] != Color.White)
                {
                    Person[0].Target_Rotation = MathHelper.ToRadians(180);
                    Person[1].Target_Rotation = MathHelper.ToRadians(180);
                }
                else
                {
                    Person[0].Target_Rotation = MathHelper.ToRadians(0);
                    Person[1].Target_Rotation = MathHelper.ToRadians(0);
                }
            }
        }

        /// <summary>
        /// Applies the effects shared by every SWAT shot: full recoil, an ejected shell casing and
        /// the gun sound.
        /// </summary>
        private void SWAT_Common_Shoot()
        {
            Person[0].Recoil = Person[0].Recoil_Max;

            // The casing starts 38 units ahead along the gun's rotation. It is thrown sideways at
            // 90 degrees plus up to 10 either way, at a speed from MyMath.Lerp(2, 4).
            Shrap.Add(new shrap(image_shell, Person[0].Position + MyMath.GetVector(Person[0].Rotation) * 38, MyMath.GetVector(Person[0].Rotation + MathHelper.ToRadians(90 + MyMath.GetRandomInteger(-10, 10))) * MyMath.Lerp(2, 4), Color.White));
            // Scale is set on the casing just added, which is the last entry of Shrap.
            Shrap[Shrap.Count - 1].Scale = 1;

            MySoundBank.PlayCue("gun_swat");
        }

        /// <summary>
        /// Rebuilds Sniper_Targets with the indices of active, living hostiles that are within 100
        /// units of Sniper_Position minus Center and whose cell has white roof.
        /// </summary>
        private void Find_Sniper_Targets()
        {
            Sniper_Targets = new List<int>();

            for (int i = 0; i < Person.Count; i++)
            {
                if (Person[i].Active && Person[i].Dead == false && Person[i].Type == person_type.Hostile && Vector2.Distance(Sniper_Position - Center, Person[i].Position) < 100)
                {
                    Vector2 Person_Grid = Screen_To_Grid(Person[i].Position);

                    if (Roof[(int)Person_Grid.X, (int)Person_Grid.Y] == Color.White)
                    {
                        Sniper_Targets.Add(i);
                    }
                }
            }
        }

        /// <summary>
        /// Converts a screen point to a grid cell by truncating each axis. With Building_Position
        /// (100, 50), Grid_Size 16 and v (133, 90), the offsets 33 and 40 give 2.06 and 2.5, so
        /// cell (2, 2). Points slightly left of or above the building truncate toward zero and also
        /// land in row or column 0.
        /// </summary>
        private Vector2 Screen_To_Grid(Vector2 v)
        {
            return new Vector2((int)((v.X - Building_Position.X) / Grid_Size),
                               (int)((v.Y - Building_Position.Y) / Grid_Size)
                               );
        }

        /// <summary>
        /// Maps a cell back to its top-left corner. With the numbers above, cell (2, 2) gives (132,
        /// 82), not the original point.
        /// </summary>
        private Vector2 Grid_To_Screen(Vector2 v)
        {
            return new Vector2((v.X * Grid_Size) + Building_Position.X, (v.Y * Grid_Size) + Building_Position.Y);
        }

        //Shrap Stuff
        private void Shrap_Move()
        {
            // Advances each particle one step per call. Nothing is removed from Shrap here; Life
            // only counts down to zero.
            for (int i = 0; i < Shrap.Count; i++)
            {
                Shrap[i].Position += Shrap[i].Direction;

                // Non-blood particles spin, with rotation kept in degrees and wrapped back into 0
                // to 360. Spin speed is scaled by remaining life: 5 degrees per call at full life
                // and none at zero.
                if (Shrap[i].Image != image_blood)
                {
                    if (Shrap[i].Rot_Left)
                        Shrap[i].Rotation -= MathHelper.Lerp(0, 5, Shrap[i].Life / Shrap[i].Life_Max);
                    else
                        Shrap[i].Rotation += MathHelper.Lerp(0, 5, Shrap[i].Life / Shrap[i].Life_Max);

                    if (Shrap[i].Rotation < 0)
                        Shrap[i].Rotation += 360;

                    if (Shrap[i].Rotation >= 360)
                        Shrap[i].Rotation -= 360;

                    Shrap[i].Direction *= 0.95f;
                }
                else
                {
                    // Blood slows much faster than other particles: at 0.75 per call, a speed of
                    // 40 drops below 0.1 after 21 calls, against 0.95 per call for the rest.
                    Shrap[i].Direction *= 0.75f;
                }

                if (Shrap[i].Image == image_blood && Shrap[i].Direction.Length() < 0.1f && Shrap[i].Life > 0)
                    Shrap[i].Life -= 1;
                else if (Shrap[i].Life > 0)
                    Shrap[i].Life -= 1;

            }
        }

        /// <summary>
        /// Draws each particle by image type, converting stored degrees to radians and centring the
        /// origin on the texture. Blood fades from alpha 255 to 64 and grows from Scale to twice
        /// Scale as Life runs out. At half life the alpha is 159 and the scale is 1.5 times Scale.
        /// </summary>
        private void Shrap_Draw()
        {
            for (int i = 0; i < Shrap.Count; i++)
            {
                // Glass is drawn white while its rotation is under 180 degrees and sky blue for
                // the other half turn.
                if (Shrap[i].Image == image_glass)
                {
                    if (Shrap[i].Rotation < 180)
                        spriteBatch.Draw(Shrap[i].Image, Shrap[i].Position, null, new Color(255, 255, 255), MathHelper.ToRadians(Shrap[i].Rotation), new Vector2(Shrap[i].Image.Width / 2, Shrap[i].Image.Height / 2), Shrap[i].Scale, SpriteEffects.None, 0);
                    else
                        spriteBatch.Draw(Shrap[i].Image, Shrap[i].Position, null, new Color(135, 206, 235), MathHelper.ToRadians(Shrap[i].Rotation), new Vector2(Shrap[i].Image.Width / 2, Shrap[i].Image.Height / 2), Shrap[i].Scale, SpriteEffects.None, 0);
                }
                else if (Shrap[i].Image == image_blood)
                    spriteBatch.Draw(Shrap[i].Image, Shrap[i].Position, null, new Color(Shrap[i].Colour.R, Shrap[i].Colour.G, Shrap[i].Colour.B, (byte)MathHelper.Lerp(64, 255, Shrap[i].Life / Shrap[i].Life_Max)), MathHelper.ToRadians(Shrap[i].Rotation), new Vector2(Shrap[i].Image.Width / 2, Shrap[i].Image.Height / 2), MathHelper.Lerp(Shrap[i].Scale * 2, Shrap[i].Scale, Shrap[i].Life / Shrap[i].Life_Max), SpriteEffects.None, 0);
                else
                    spriteBatch.Draw(Shrap[i].Image, Shrap[i].Position, null, Color.White, MathHelper.ToRadians(Shrap[i].Rotation), new Vector2(Shrap[i].Image.Width / 2, Shrap[i].Image.Height / 2), 1, SpriteEffects.None, 0);
            }
        }

        //Person Stuff
        private void Person_Draw()
        {
            // Draws the active people other than the current target, in list order.
            for (int i = 0; i < Person.Count; i++)
            {
                if (Person[i].Active)
                {
                    // Hostiles are drawn only when alive, in a revealed room, and not the current
                    // target. The target is drawn last, by Target_Person_Draw.
                    if (Person[i].Type == person_type.Hostile && Roof[(int)Person[i].Grid.X, (int)Person[i].Grid.Y] == Color.White && Person[i].Dead == false && i != Target)
                    {
                        // While recoiling, the origin moves 5 pixels up the texture, which shifts
                        // the sprite within its own rotated frame.
                        if (Person[i].Recoil > 0)
                            spriteBatch.Draw(image_hostile[Person[i].Number, 0], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position + Center, Person[0].Position)), new Vector2(image_hostile[Person[i].Number, 0].Width / 2, (image_hostile[Person[i].Number, 0].Height / 2) - 5), 1, SpriteEffects.None, 0);
                        else
                            spriteBatch.Draw(image_hostile[Person[i].Number, 0], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position + Center, Person[0].Position)), new Vector2(image_hostile[Person[i].Number, 0].Width / 2, image_hostile[Person[i].Number, 0].Height / 2), 1, SpriteEffects.None, 0);

                        // The hostile's muzzle flash sits Flash_Distance along PointTo toward
                        // Person[0] and fades with Flash / Flash_Max.
                        if (Person[i].Flash > 0)
                            spriteBatch.Draw(image_flash, Person[i].Position + Center + MyMath.PointTo(Person[i].Position + Center, Person[0].Position) * Person[i].Flash_Distance, null, new Color((byte)255, (byte)255, (byte)255, (byte)MathHelper.Lerp(0, 255, Person[i].Flash / Person[i].Flash_Max)), Person[i].Flash_Rotation, new Vector2(image_flash.Width / 2, image_flash.Height / 2), 1, SpriteEffects.None, 0);
                        
                    }
                    else if (Person[i].Type == person_type.Innocent && Roof[(int)Person[i].Grid.X, (int)Person[i].Grid.Y] == Color.White && i != Target)
                    {
                        // Innocents are not filtered by Dead. Bystander_Killed chooses between the
                        // living sprite and the lose-state sequence.
                        if (Person[i].Bystander_Killed == false)
                            spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1, SpriteEffects.None, 0);
                        else
                        {
                            // After Init_Lose, a shot bystander jitters by up to one pixel while
                            // Lose_Counter is above 120, then switches to the dead sprite.
                            if (Lose_Counter > 120)
                                spriteBatch.Draw(image_innocent[Person[i].Number], Person[i].Position + Center + new Vector2(MyMath.GetRandomInteger(-1, 1), MyMath.GetRandomInteger(-1, 1)), null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_innocent[Person[i].Number].Width / 2, image_innocent[Person[i].Number].Height / 2), 1, SpriteEffects.None, 0);
                            else
                            {
                                // The blood pool is placed by Pool_Angle and Pool_Distance from
                                // the body's Rotation, offset by Shake, and drawn in
                                // half-transparent dark red.
                                spriteBatch.Draw(image_dead[Person[i].Number], Person[i].Position + Center, null, Color.White, MyMath.GetAngle(MyMath.PointTo(Person[i].Position, Person[0].Position)), new Vector2(image_dead[Person[i].Number].Width / 2, image_dead[Person[i].Number].Height / 2), 1, SpriteEffects.None, 0);
                                spriteBatch.Draw(image_pool, Person[i].Position + Center + MyMath.GetVector(Person[i].Rotation + MathHelper.ToRadians(Person[i].Pool_Angle)) * Person[i].Pool_Distance + Shake, null, new Color(64, 0, 0, 128), 0, new Vector2(image_pool.Width / 2, image_pool.Height / 2), 1, SpriteEffects.None, 0);
                            }
                        }
                    }
                }
            }
        }
    }
}
