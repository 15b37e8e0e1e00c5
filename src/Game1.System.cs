/*
 * Runs the menu drawing, screen fades, music playlist, pause handling, and the profile,
 * storage-device and save-file flow for the game class. Profile and storage work is spread over
 * repeated calls: Check_Profile steps a signed-in gamer into LoadData, which starts the Guide's
 * storage selector on one call and finishes it on a later one. Error_Call queues a message box
 * that Error_Show opens and later resolves. Shared flags such as Signed_In, StorageDeviceSelected,
 * DataLoaded, Press_Start and Error.No_Load carry progress between calls, and the message-box
 * handler clears some of them to send the flow back to device selection. Highscores and the
 * hardcore unlock move between the game and the XML save through Load_Set and Save_Set.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using Microsoft.Xna.Framework.Storage;

namespace RAID
{
    /// <summary>
    /// This is the main type for your game
    /// </summary>

    public partial class Game1 : Microsoft.Xna.Framework.Game
    {
        /// <summary>
        /// Draws the short main menu as rows 40 pixels apart from y = 160, each a centred button
        /// icon with its label 30 pixels to the right. x = 128 + image_a.Width / 2 puts the icon's
        /// left edge at 128, since the icon is drawn about its centre; with a 64-pixel icon, x =
        /// 160 and labels start at 190. Each label's origin is half the height of "0", so the text
        /// sits vertically centred on its row.
        /// </summary>
        void Draw_Main_Menu_Short()
        {
            int x = 128 + image_a.Width / 2;
            int x2 = x + 30;
            int y = 40;
            int y2 = 160;

            //A
            spriteBatch.Draw(image_a, new Vector2(x, y2), null, Color.White, 0f, new Vector2(image_a.Width / 2, image_a.Height / 2), 1f, SpriteEffects.None, 0f);
            spriteBatch.DrawString(Font, "Play", new Vector2(x2, y2), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            //X
            spriteBatch.Draw(image_x, new Vector2(x, y2 + y), null, Color.White, 0f, new Vector2(image_a.Width / 2, image_a.Height / 2), 1f, SpriteEffects.None, 0f);
            // The label shows the unlock requirement until Hardcore_Unlocked is set; Load_Set
            // restores that flag from the save and Create_Set clears it.
            if (Hardcore_Unlocked)
                spriteBatch.DrawString(Font, "Hardcore", new Vector2(x2, y2 + y), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            else
                spriteBatch.DrawString(Font, "Hardcore (Beat Level 50)", new Vector2(x2, y2 + y), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            //Y
            spriteBatch.Draw(image_y, new Vector2(x, y2 + y * 2), null, Color.White, 0f, new Vector2(image_x.Width / 2, image_x.Height / 2), 1f, SpriteEffects.None, 0f);
            spriteBatch.DrawString(Font, "Brass Penny Studio", new Vector2(x2, y2 + y * 2), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);

            // Trial mode adds an LB entry 250 pixels to the right on the first row; the music row
            // at y = 280 is drawn the same way in both branches.
            if (Guide.IsTrialMode)
            {
                //B
                spriteBatch.Draw(image_b, new Vector2(x, y2 + y * 3), null, Color.White, 0f, new Vector2(image_b.Width / 2, image_b.Height / 2), 1f, SpriteEffects.None, 0f);
                if (Music_Is_On)
                    spriteBatch.DrawString(Font, "Music (on)", new Vector2(x2, y2 + y * 3), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
                else
                    spriteBatch.DrawString(Font, "Music (off)", new Vector2(x2, y2 + y * 3), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
                //LB
                spriteBatch.Draw(image_control_lb, new Vector2(x + 250, y2), null, Color.White, 0f, new Vector2(image_control_lb.Width / 2, image_control_lb.Height / 2), 1f, SpriteEffects.None, 0f);
                spriteBatch.DrawString(Font, "Unlock Full Game", new Vector2(x2 + 250, y2), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            }
            else
            {
                //B
                spriteBatch.Draw(image_b, new Vector2(x, y2 + y * 3), null, Color.White, 0f, new Vector2(image_b.Width / 2, image_b.Height / 2), 1f, SpriteEffects.None, 0f);
                if (Music_Is_On)
                    spriteBatch.DrawString(Font, "Music (on)", new Vector2(x2, y2 + y * 3), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
                else
                    spriteBatch.DrawString(Font, "Music (off)", new Vector2(x2, y2 + y * 3), Color.Black, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
            }
        }

        /// <summary>
        /// Draws Menu_Items as a list from x = 300, item k at y = 360 + 40k, so item 2 sits at 440.
        /// The Music entry gets an (on) or (off) suffix from Music_Is_On. The selected item gets a
        /// pointer to its left that shifts by sin(Pulse), at most one pixel either way, as Pulse
        /// changes.
        /// </summary>
        void Draw_Main_Menu_Long()
        {
            int x = 300;
            int y = 40;
            int y2 = 360;

            //Handle Standard Menu
            int max_items;
            // In the full game the last menu item, the unlock entry, is left out.
            if (Guide.IsTrialMode)
                max_items = Menu_Items.Length;
            else
                max_items = Menu_Items.Length - 1;
            // Only the count shrinks outside trial mode, so the unlock entry has to stay the last
            // element of Menu_Items.
            for (int k = 0; k < max_items; k++)
            {
                if (Menu_Items[k] == "Music")
                {
                    if (Music_Is_On)
                        spriteBatch.DrawString(Font, Menu_Items[k] + " (on)", new Vector2(x, k * y + y2), Text_Color, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
                    else
                        spriteBatch.DrawString(Font, Menu_Items[k] + " (off)", new Vector2(x, k * y + y2), Text_Color, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);
                }
                else
                    spriteBatch.DrawString(Font, Menu_Items[k], new Vector2(x, k * y + y2), Text_Color, 0f, new Vector2(0f, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0f);


                // The pointer's right edge sits 5 pixels left of the text, plus the sine offset,
                // and its y is raised by half its height to centre it on the row.
                if (k == Menu_Selection)
                    spriteBatch.Draw(image_menu_pointer, new Vector2(x - image_menu_pointer.Width - 5 + (float)Math.Sin(Pulse), k * y + y2 - image_menu_pointer.Height / 2), Color.White);
            }
        }

        /// <summary>
        /// Only records the destination and raises FadeTarget to full; State itself does not change
        /// until FadeScreen has faded all the way in.
        /// </summary>
        void FadeTo(state next_state)
        {
            TargetState = next_state;
            FadeTarget = 255;
        }

        /// <summary>
        /// Steps Fade by 15 per call toward FadeTarget. Fading in from 0 to 255 takes 17 calls. On
        /// the call that reaches 255, the pending TargetState becomes State, its init routine runs,
        /// and FadeTarget drops to 0. That same call already steps back down to 240, so the new
        /// screen fades out over the following calls. While SaveGameRequested is nonzero the fade
        /// holds still, so no state switch or init happens then.
        /// </summary>
        void FadeScreen()
        {
            if (SaveGameRequested == 0)
            {
                if (Fade < FadeTarget)
                {
                    Fade += 15;
                    if (Fade >= FadeTarget)
                    {
                        Fade = FadeTarget;
                        State = TargetState;
                        // Only Title, Play and MIROVIA have init routines here; switching to Load
                        // or Splash runs none.
                        if (State == state.MIROVIA)
                            MIROVIA_Init();
                        if (State == state.Title)
                            Init_Title();
                        if (State == state.Play)
                            Init_Level();
                        FadeTarget = 0;
                    }
                }
                // Once Fade and FadeTarget are both 0, this subtracts to -15 and the clamp puts it
                // back at 0, so an idle fade stays at 0.
                if (Fade >= FadeTarget)
                {
                    Fade -= 15;
                    if (Fade <= FadeTarget)
                        Fade = FadeTarget;
                }
            }
        }

        /// <summary>
        /// Builds Playlist with "track0" first and every other entry of Tracks after it in random
        /// order. The copy in templist is drained one random index at a time, so each track appears
        /// once. With four Tracks, Playlist holds "track0" plus a shuffle of Tracks[1..3]. Track is
        /// reset so playback starts at track0.
        /// </summary>
        void Create_Playlist()
        {
            List<string> templist = new List<string>();

            for (int k = 1; k < Tracks.Length; k++)
                templist.Add(Tracks[k]);

            Playlist = new List<string>();
            Playlist.Add("track0");

            for (int k = 1; k < Tracks.Length; k++)
            {
                // GetRandomInteger includes both bounds, so the index covers the whole remaining
                // list down to a single entry.
                int i = MyMath.GetRandomInteger(0, templist.Count - 1);
                Playlist.Add(templist[i]);
                templist.RemoveAt(i);
            }

            Track = 0;
        }

        /// <summary>
        /// Starts the next Playlist cue only when the previous one has finished, music is on and
        /// Lose is not set, so repeated calls keep the list going. After the last entry Track wraps
        /// to 0, and track0 plays again before the shuffled order repeats. Music must already hold
        /// a cue, since IsPlaying is read before any new cue is fetched.
        /// </summary>
        void Play_Music()
        {
            if (!Music.IsPlaying && Music_Is_On && !Lose)
            {
                Music = MySoundBank.GetCue(Playlist[Track]);
                Music.Play();
                Track++;
                if (Track > Playlist.Count - 1)
                    Track = 0;
            }
        }

        /// <summary>
        /// Pauses only cues that are playing, so UnPause_Game can later resume exactly those
        /// through IsPaused.
        /// </summary>
        void Pause_Game()
        {
            if (Music.IsPlaying)
                Music.Pause();
            if (Chatter.IsPlaying)
                Chatter.Pause();
            if (Radio.IsPlaying)
                Radio.Pause();
            Pause = true;
        }

        /// <summary>
        /// The game stays paused unless saves are not in use, or unless the storage device is still
        /// connected and the gamer on Primary_Pad has the same gamertag as Primary_Player_Name. A
        /// swapped or signed-out profile therefore keeps the pause on. Resuming also clears
        /// Guide_Paused and stops player.
        /// </summary>
        void UnPause_Game()
        {
            if (!Uses_Data || (storagedevice != null && storagedevice.IsConnected && Gamer.SignedInGamers[(PlayerIndex)Primary_Pad] != null && Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag == Primary_Player_Name))
            {
                if (Music.IsPaused)
                    Music.Resume();
                if (Chatter.IsPaused)
                    Chatter.Resume();
                if (Radio.IsPaused)
                    Radio.Resume();
                Pause = false;
                Guide_Paused = false;
                player.Stop();
            }
        }

        /// <summary>
        /// Queues a message box rather than showing it; Error_Show opens it once the Guide is free.
        /// Here player is the parameter naming the pad, not the player field.
        /// </summary>
        void Error_Call(PlayerIndex player, string title, string text, List<string> buttons, MessageBoxIcon alert)
        {
            Error.Player = player;
            Error.Show = true;
            Error.Requested = true;
            Error.Title = title;
            Error.Text = text;
            Error.Buttons = buttons;
            Error.Alert = alert;
        }

        /// <summary>
        /// Drives the queued message box over several calls. It opens the box when the Guide is not
        /// visible; if BeginShowMessageBox throws, Requested stays true and the next call tries
        /// again. When the box completes, its title decides the follow-up, and Show is cleared so
        /// the next Error_Call can start a new box.
        /// </summary>
        void Error_Show()
        {
            if (Error.Show)
            {
                if (!Guide.IsVisible && Error.Requested)
                {
                    try
                    {
                        Error.Result = Guide.BeginShowMessageBox(Error.Player, Error.Title, Error.Text, Error.Buttons, 0, Error.Alert, null, null);
                        Error.Requested = false;
                    }
                    catch { }
                }
                if (!Error.Requested && Error.Result.IsCompleted)
                {
                    int? ButtonResult = null;

                    // For a WARNING box, button index 1 stops all three cues, reloads them with
                    // their starting cues, stops player and fades to Title. Index 0 or a dismissed
                    // box (null) changes nothing.
                    if (Error.Title == "WARNING")
                    {
                        ButtonResult = Guide.EndShowMessageBox(Error.Result);
                        if (ButtonResult != null)
                        {
                            if (ButtonResult == 1)
                            {
                                Music.Stop(AudioStopOptions.Immediate);
                                Music = MySoundBank.GetCue("track0");
                                Chatter.Stop(AudioStopOptions.Immediate);
                                Chatter = MySoundBank.GetCue("chatter");
                                Radio.Stop(AudioStopOptions.Immediate);
                                Radio = MySoundBank.GetCue("officer_down");
                                player.Stop();
                                FadeTo(state.Title);
                            }
                        }
                    }
                    else if (Error.Title == "Select Storage Device" || Error.Title == "Memory Unit Removed")
                    {
                        // Clearing DataLoaded and StorageDeviceSelected sends Check_Profile back
                        // into LoadData, which reopens the device selector. After a removed memory
                        // unit, No_Load makes that next LoadData skip opening the container, and
                        // LoadData clears it afterwards.
                        if (Error.Title == "Memory Unit Removed")
                            Error.No_Load = true;
                        DataLoaded = false;
                        StorageDeviceSelected = false;
                    }
                    else
                        Guide.EndShowMessageBox(Error.Result);
                    Error.Show = false;
                }
            }
        }

        /// <summary>
        /// Loads the save in two steps across calls, and only while the Guide is not visible. The
        /// first call opens the storage device selector and sets StorageDeviceSelected, which here
        /// means the selector was started. A later call, once the selector has completed, takes the
        /// chosen device and reads or creates the save file in it. DataLoaded is set whenever
        /// StorageDeviceSelected survives, even with no device, and Check_Profile then reports the
        /// missing or disconnected device.
        /// </summary>
        void LoadData(SaveGameData data)
        {
            if (!Guide.IsVisible)
            {
                if (!StorageDeviceSelected)
                {
                    try
                    {
                        iasyncresult = Guide.BeginShowStorageDeviceSelector((PlayerIndex)Primary_Pad, null, null);
                        StorageDeviceSelected = true;
                    }
                    catch
                    {
                        // If the selector cannot open, the flags reset and Press_Start is set,
                        // which stops Check_Profile until Press_Start is cleared again.
                        Signed_In = false;
                        DataLoaded = false;
                        StorageDeviceSelected = false;
                        Press_Start = true;
                    }
                }
                if (StorageDeviceSelected && iasyncresult.IsCompleted)
                {
                    storagedevice = Guide.EndShowStorageDeviceSelector(iasyncresult);

                    if (storagedevice != null && storagedevice.IsConnected)
                    {
                        if (!Error.No_Load)//<-- bypass if no_load is true because this would cause an error when connecting/disconnecting Storage
                        {
                            try { container = storagedevice.OpenContainer(File_Name); }
                            catch
                            {
                                // On failure the highscores fall back to defaults and
                                // StorageDeviceSelected is cleared, which skips the file steps
                                // below and leaves DataLoaded unset.
                                Create_Set();
                                Signed_In = false;
                                DataLoaded = false;
                                StorageDeviceSelected = false;
                                Press_Start = true;
                                Error_Call((PlayerIndex)Primary_Pad, "FILE LOAD ERROR", "The SAVE file may have become corrupted.  Restarting the game may correct this.  If that fails, use the Dashboard to remove the file named '" + File_Name + "' from the Storage Device.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                            }
                            if (StorageDeviceSelected)
                            {
                                // File_Name names both the container and, with .sav appended, the
                                // file inside it.
                                string filename = System.IO.Path.Combine(container.Path, File_Name + ".sav");

                                //Check to see whether the save exists.
                                if (!System.IO.File.Exists(filename))
                                {
                                    // If not, create the file.
                                    filestream = System.IO.File.Open(filename, System.IO.FileMode.CreateNew);
                                    // A missing file gets default highscores. The nonzero
                                    // SaveGameRequested also holds FadeScreen still while it stays
                                    // nonzero.
                                    Create_Set();
                                    SaveGameRequested = 30;
                                }
                                else
                                {
                                    try
                                    {
                                        filestream = System.IO.File.Open(filename, System.IO.FileMode.Open);
                                        System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(SaveGameData));
                                        // XmlSerializer rebuilds the whole SaveGameData, including
                                        // its Scores entries, which Load_Set then copies into
                                        // Highscore.
                                        savegamedata = (SaveGameData)serializer.Deserialize(System.Xml.XmlReader.Create(filestream));
                                        Load_Set();
                                    }
                                    catch
                                    {
                                        // A file that cannot be opened or parsed is handled like a
                                        // failed container: default scores, reset flags,
                                        // Press_Start set and a FILE LOAD ERROR box.
                                        Create_Set();
                                        Signed_In = false;
                                        DataLoaded = false;
                                        StorageDeviceSelected = false;
                                        Press_Start = true;
                                        Error_Call((PlayerIndex)Primary_Pad, "FILE LOAD ERROR", "The SAVE file may have become corrupted.  Restarting the game may correct this.  If that fails, use the Dashboard to remove the file named '" + File_Name + "' from the Storage Device.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                                    }
                                }
                                // Closing the stream and disposing the container ends this load's
                                // access to the device; SaveData opens its own container later.
                                filestream.Close();
                                container.Dispose();
                            }
                        }
                        // No_Load covers one pass only, so it is cleared whenever a connected
                        // device comes back from the selector.
                        Error.No_Load = false;
                    }
                    if (StorageDeviceSelected)
                        DataLoaded = true;
                }
            }
        }

        /// <summary>
        /// Writes Highscore and Hardcore_Unlocked to the save file; FileMode.Create truncates any
        /// earlier file, so it is replaced. It does nothing unless a gamer is signed in on
        /// Primary_Pad, the selector started by LoadData has completed, and its device is still
        /// connected. Any failure while writing is swallowed, and finally closes the stream and
        /// container either way.
        /// </summary>
        void SaveData()
        {
            if (Gamer.SignedInGamers[(PlayerIndex)Primary_Pad] != null)
            {
                if (iasyncresult.IsCompleted)
                {
                    if (storagedevice != null)
                    {
                        if (storagedevice.IsConnected)
                        {
                            StorageContainer container = null;
                            try
                            {
                                container = storagedevice.OpenContainer(File_Name);
                                string filename = System.IO.Path.Combine(container.Path, File_Name + ".sav");
                                filestream = System.IO.File.Open(filename, System.IO.FileMode.Create);
                                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(SaveGameData));
                                Save_Set();
                                serializer.Serialize(filestream, savegamedata);
                            }
                            catch { }
                            finally
                            {
                                if (filestream != null)
                                    filestream.Close();
                                if (container != null)
                                    container.Dispose();
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Resets every highscore slot to a dotted placeholder with score and level 0, and locks
        /// Hardcore again. LoadData calls it when the save is missing or unreadable. Each
        /// Highscore.Score entry must already exist, since the loop only sets fields.
        /// </summary>
        void Create_Set()
        {
            for (int k = 0; k < Highscore.Score.Length; k++)
            {
                Highscore.Score[k].Name = "........";
                Highscore.Score[k].Score = 0;
                Highscore.Score[k].Level = 0;
            }
            Hardcore_Unlocked = false;
        }

        /// <summary>
        /// Copies the deserialized save into Highscore slot by slot and restores Hardcore_Unlocked.
        /// The loop runs over Highscore.Score.Length, so savegamedata.Scores needs at least as many
        /// entries; both arrays are declared with 10.
        /// </summary>
        void Load_Set()
        {
            for (int k = 0; k < Highscore.Score.Length; k++)
            {
                Highscore.Score[k].Name = savegamedata.Scores[k].Name;
                Highscore.Score[k].Score = savegamedata.Scores[k].Score;
                Highscore.Score[k].Level = savegamedata.Scores[k].Level;
            }
            Hardcore_Unlocked = savegamedata.Hardcore_Unlocked;
            Highscores_Init();
        }

        /// <summary>
        /// Copies Highscore and Hardcore_Unlocked into savegamedata just before SaveData serializes
        /// it, so the file holds the in-memory values at the moment of saving.
        /// </summary>
        void Save_Set()
        {
            for (int k = 0; k < Highscore.Score.Length; k++)
            {
                savegamedata.Scores[k].Name = Highscore.Score[k].Name;
                savegamedata.Scores[k].Score = Highscore.Score[k].Score;
                savegamedata.Scores[k].Level = Highscore.Score[k].Level;
            }
            savegamedata.Hardcore_Unlocked = Hardcore_Unlocked;
        }

        //This section manages profile usage.  Certain states are exempt from this version of the system below.  They are loading, until
        //the profile is already checked...  Splash, until they have a chance to choose...  and title, until they press start...
        void Check_Profile()
        {
            // Several branches below set Press_Start on the Title screen, which halts these checks
            // until it is cleared again.
            if (Uses_Data && !Press_Start)
            {
                if (State != state.Load && State != state.Splash)
                {
                    // The profile counts as a problem when nobody is signed in on Primary_Pad.
                    // Once a profile has been accepted, it also counts as one when the gamertag
                    // changed or the accepted profile was a guest.
                    if ((Gamer.SignedInGamers[(PlayerIndex)Primary_Pad] == null) || (Signed_In && (Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag != Primary_Player_Name || Is_Guest)))
                    {
                        // Warnings alternate with the sign-in screen. The first failing call sets
                        // Warned and queues a message. The next failing call clears Warned and
                        // opens the sign-in pane for one profile.
                        if (!Error.Warned)
                        {
                            Error.Warned = true;
                            if (Signed_In)
                            {
                                // For a guest, a local profile now on the pad is adopted in place:
                                // its gamertag becomes Primary_Player_Name and Warned is cleared,
                                // with no message. Otherwise the guest warning is shown.
                                if (Is_Guest)
                                {
                                    if (Gamer.SignedInGamers[(PlayerIndex)Primary_Pad] == null || Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].IsGuest)
                                    {
                                        Error_Call((PlayerIndex)Primary_Pad, "Sign In", "GUEST Profiles are NOT supported in this game.  Please Sign In to a LOCAL Profile.  You can create a new LOCAL profile by pressing [Y] at the Sign In screen.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                                    }
                                    else
                                    {
                                        Is_Guest = false;
                                        Primary_Player_Name = Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag;
                                        Error.Warned = false;
                                    }
                                }
                                else
                                    Error_Call((PlayerIndex)Primary_Pad, "Sign In", "You must Sign In to the Profile '" + Primary_Player_Name + "' to continue", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                            }
                            else
                                Error_Call((PlayerIndex)Primary_Pad, "Sign In", "You must Sign In to continue.  You can create a new profile by pressing [Y] at the Sign In screen.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            // Warned is cleared before ShowSignIn, so if the call throws, the next
                            // failing call warns again.
                            try
                            {
                                Error.Warned = false;
                                Guide.ShowSignIn(1, false);
                                if (State == state.Title)
                                    Press_Start = true;
                            }
                            catch { }
                        }
                    }
                    else
                    {
                        // With a valid profile, the first call records it. Later calls run
                        // LoadData until DataLoaded is set, then keep checking that a storage
                        // device was chosen and is still connected.
                        if (!Signed_In)
                        {
                            Signed_In = true;
                            if (Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].IsGuest)
                                Is_Guest = true;
                            Primary_Player_Name = Gamer.SignedInGamers[(PlayerIndex)Primary_Pad].Gamertag;
                        }
                        else if (!DataLoaded)
                            LoadData(savegamedata);
                        else
                        {
                            // A null device means the selector closed without a choice. Once the
                            // Select Storage Device box closes, it clears the load flags, so the
                            // selector opens again.
                            if (storagedevice == null)
                            {
                                Error_Call((PlayerIndex)Primary_Pad, "Select Storage Device", "You must select a Storage Device to continue.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                                if (State == state.Title)
                                    Press_Start = true;
                            }
                            else if (!storagedevice.IsConnected)
                            {
                                Error_Call((PlayerIndex)Primary_Pad, "Memory Unit Removed", "The Memory Unit was removed.  You must select a Storage Device to continue.  Please replace the Memory Unit or the Hard Drive will automatically be selected as the new Storage Device.", new List<string> { "Ok" }, MessageBoxIcon.Warning);
                                if (State == state.Title)
                                    Press_Start = true;
                            }
                        }
                    }
                }
            }
        }
        //Checks to see if the player is in trial mode.  If not, it debugs certain trial-mode controls.
        void Check_Trial_Mode()
        {
            // Runs once after the purchase, guarded by I_Bought_The_Game. Resetting Menu_Selection
            // keeps it from pointing at the unlock entry, which the long menu stops drawing
            // outside trial mode.
            if (!Guide.IsTrialMode && !I_Bought_The_Game)
            {
                Menu_Selection = 0;
                I_Bought_The_Game = true;
            }
        }

        /// <summary>
        /// Holds what the XML save file stores; XmlSerializer reads and writes this public nested
        /// type through its public fields. Scores has 10 slots to match Highscore.Score, and
        /// Load_Set and Save_Set assume the two sizes stay equal.
        /// </summary>
        [Serializable]
        public class SaveGameData
        {
            public bool Hardcore_Unlocked;
            public score[] Scores = new score[10];
        }
    }
}
