/*
 * End-to-end tests that each build a fresh Game1 through Play, step it frame by frame with keys
 * held and read or write its private fields by name to check one feature. Play's ToTitle, ToMenu
 * and ToPlay walk a new game forward from loading, and Until runs frames until a condition holds
 * or throws a TimeoutException. Several tests set fields such as Level or Continues, or call
 * private methods such as Init_Level, to reach a case directly before pressing keys again. Static
 * state is changed in two tests and restored in finally blocks, because every later test shares
 * it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Xunit;

namespace RAID.Tests
{
    /// <summary>
    /// One test for each thing the game does, each through a real Game1 and the pad stand-in.
    /// </summary>
    public class GameTests
    {
        /// <summary>
        /// The tests index this with a prompt's Button value, so Pad[prompt.Button] is the key for
        /// the prompted button.
        /// </summary>
        static readonly Keys[] Pad = { Keys.A, Keys.B, Keys.X, Keys.Y };

        [Fact]
        public void StartLoadsAllContentAndRunsTheSplashToTheTitle()
        {
            using Play p = new Play();
            // After a single frame the game is still in Load, so loading takes more than one
            // frame.
            p.Frames(1);
            Assert.Equal(state.Load, p.State);
            p.Until(() => p.State == state.Splash);
            foreach (FieldInfo f in typeof(Game1).GetFields(BindingFlags.NonPublic | BindingFlags.Instance))
            {
                // videoTexture is left out here; the pause test checks it once the video is
                // showing.
                if (f.FieldType == typeof(Texture2D) && f.Name != "videoTexture")
                    Assert.NotNull(f.GetValue(p.Game));
                // The array is matched by its value as well as its declared element type, so an
                // array field holding null is skipped rather than failing.
                if (f.GetValue(p.Game) is Array images && f.FieldType.GetElementType() == typeof(Texture2D))
                    Assert.All(images.Cast<Texture2D>(), Assert.NotNull);
            }
            p.ToTitle();
            // The counter is read only after the title is reached and must stand at 120.
            Assert.Equal(120, p.Get<int>("Splash_Counter"));
            Assert.True(p.Get<bool>("Press_Start"));
        }

        [Fact]
        public void BreachShootPickupAndNextDoor()
        {
            using Play p = new Play();
            p.ToPlay();
            Assert.Equal(0, p.Get<int>("Level"));
            Assert.True(p.Get<bool>("Show_Rules"));
            // Level 0 opens with the rules showing and exactly one door.
            Assert.Single(p.Get<List<door>>("Door"));
            p.Tap(Keys.B);
            Assert.False(p.Get<bool>("Show_Rules"));

            p.Tap(Keys.A);
            Assert.True(p.Get<bool>("Breached"));
            // The prompt is read only once Breach_Stage is above zero.
            p.Until(() => p.Get<int>("Breach_Stage") > 0);
            List<person> persons = p.Get<List<person>>("Person");
            button prompt = p.Get<button>("Button");
            Assert.True(prompt.Active);
            Assert.Equal(person_type.Hostile, persons[prompt.Person].Type);

            // A wrong button locks the player out until the bar refills.
            p.Frames(1, Pad[(prompt.Button + 1) % 4]);
            // The bar is person 0's Time, which must drop below Time_Max and then climb back to
            // it.
            Assert.True(persons[0].Time < persons[0].Time_Max);
            p.Until(() => persons[0].Time == persons[0].Time_Max);

            // The right button shoots the prompted hostile; its pickup flies to the bar and scores.
            int first = prompt.Person;
            // At most four taps, stopping as soon as the target is dead; Pad[prompt.Button] is
            // read again on each pass.
            for (int i = 0; i < 4 && !persons[first].Dead; i++)
                p.Tap(Pad[prompt.Button]);
            Assert.True(persons[first].Dead);
            Assert.Single(p.Get<List<drug>>("Drug"));
            // The value is copied before waiting, and since the score starts at 0, Score_Target
            // must equal it once the pickup stops moving.
            int value = p.Get<List<drug>>("Drug")[0].Value;
            p.Until(() => !p.Get<List<drug>>("Drug")[0].Is_Moving);
            Assert.Equal(value, p.Get<int>("Score_Target"));

            // With the room clear the team moves on to the inner door.
            while (!p.Get<bool>("No_Targets"))
                p.Tap(Pad[prompt.Button]);
            p.Until(() => !p.Get<bool>("Breached"));
            // Once Breached clears, exactly one door remains and its Number is 2.
            Assert.Equal(2, p.Get<List<door>>("Door").Single().Number);
        }

        [Fact]
        public void StartLoadsTheProfileAndSaveIntoTheMenuAndBackReturns()
        {
            using Play p = new Play();
            p.ToMenu();
            // The profile name is the operating-system user name.
            Assert.Equal(Environment.UserName, p.Get<string>("Primary_Player_Name"));
            Assert.Contains("<Scores>", File.ReadAllText(p.Save));
            highscore table = p.Get<highscore>("Highscore");
            Assert.True(table.Init);
            // A fresh table has the dotted placeholder name in row 0, shown as "0".
            Assert.Equal("........", table.Score[0].Name);
            Assert.Equal("0", table.Display[0]);
            p.Tap(Keys.Escape);
            Assert.True(p.Get<bool>("Press_Start"));
        }

        [Fact]
        public void BInTheMenuTurnsTheMusicOffAndOn()
        {
            using Play p = new Play();
            p.ToMenu();
            p.Tap(Keys.B);
            Assert.False(p.Get<bool>("Music_Is_On"));
            p.Tap(Keys.B);
            Assert.True(p.Get<bool>("Music_Is_On"));
        }

        [Fact]
        public void UnlockInTrialWithoutALiveProfileSaysSo()
        {
            using Play p = new Play();
            p.ToMenu();
            // Q is held for a single frame and the error is checked straight after it.
            p.Frames(1, Keys.Q);
            Assert.True(p.Error.Show);
            Assert.StartsWith("A signed in gamer profile is required to unlock the full game.", p.Error.Text);
        }

        [Fact]
        public void GallerySlidesWrapsZoomsAndCloses()
        {
            using Play p = new Play();
            p.ToMenu();
            p.Tap(Keys.Y);
            // Y starts a fade, so the test waits for the gallery state and for Settled.
            p.Until(() => p.State == state.MIROVIA && p.Settled);
            mirovia gallery = p.Get<mirovia>("MIROVIA");
            Assert.Equal(16, gallery.Image);
            p.Tap(Keys.Right);
            p.Until(() => gallery.Move_Duration == 0);
            Assert.Equal(17, gallery.Image);
            // Image is set to 0 directly so that the next Left shows the wrap from the first
            // image, which must land on 32.
            gallery.Image = 0;
            p.Tap(Keys.Left);
            p.Until(() => gallery.Move_Duration == 0);
            Assert.Equal(32, gallery.Image);

            p.Tap(Keys.A);
            // The zoom must run its timer up to Zoom_Timer_Max before B is pressed.
            p.Until(() => gallery.Zoom_Timer == gallery.Zoom_Timer_Max);
            p.Tap(Keys.B);
            // B first only leaves the zoom; the state stays MIROVIA until the timer is back at 0
            // and B is pressed again.
            Assert.False(gallery.Is_Zoomed);
            Assert.Equal(state.MIROVIA, p.State);
            p.Until(() => gallery.Zoom_Timer == 0);
            p.Tap(Keys.B);
            p.ToTitle();
        }

        [Fact]
        public void SniperMarkMovesThenKillsThroughAWindow()
        {
            using Play p = new Play();
            p.ToPlay();
            p.Set("Level", 3);
            p.Set("Stage", 3);
            // As EveryLevelBuildsAndOpensRoomByRoomToTheLastDoor shows, Init_Level steps Level
            // forward by one, so this builds the level after index 3, which must ask for the
            // sniper to be placed.
            p.Call("Init_Level");
            Assert.True(p.Get<bool>("Place_Sniper"));
            p.Tap(Keys.B);
            // Three frames of Right must leave the mark at (670, 360); three frames of Left then
            // move it back before X confirms.
            p.Frames(3, Keys.Right);
            Assert.Equal(new Vector2(670, 360), p.Get<Vector2>("Sniper_Position"));
            p.Frames(3, Keys.Left);
            p.Tap(Keys.X);
            Assert.False(p.Get<bool>("Place_Sniper"));

            p.Tap(Keys.A);
            p.Until(() => p.Get<int>("Breach_Stage") > 0);
            // Exactly one sniper target must exist; it must die with Was_Sniped set, leave one
            // window inactive and drop a pickup worth 3.
            int target = p.Get<List<int>>("Sniper_Targets").Single();
            person victim = p.Get<List<person>>("Person")[target];
            p.Until(() => victim.Dead);
            Assert.True(victim.Was_Sniped);
            Assert.Single(p.Get<List<door>>("Windows"), w => !w.Active);
            Assert.Equal(3, p.Get<List<drug>>("Drug").Single().Value);
        }

        [Fact]
        public void DyingCostsAContinueThenTrialEndsAtTheTitle()
        {
            using Play p = new Play();
            p.ToPlay();
            p.Tap(Keys.B);
            p.Tap(Keys.A);
            // No keys are held, and Until may run up to 2000 frames instead of its default 1200.
            p.Until(() => p.Get<bool>("Lose"), 2000);
            Assert.Equal(0, p.Get<int>("Life"));
            Assert.Equal(type_of_gameover.YouDied, p.Get<type_of_gameover>("Type_Of_GameOver"));
            // X spends a continue: Continues drops from the starting 5 to 4, Life goes back to 3
            // and the game restarts at level 0.
            p.Tap(Keys.X);
            p.Until(() => p.State == state.Play && p.Settled);
            Assert.False(p.Get<bool>("Lose"));
            Assert.Equal(4, p.Get<int>("Continues"));
            Assert.Equal(3, p.Get<int>("Life"));
            Assert.Equal(0, p.Get<int>("Level"));

            p.Frames(1);
            // With no continues left, Init_Lose is called directly, and X must then lead back to
            // the title in trial mode.
            p.Set("Continues", 0);
            p.Call("Init_Lose");
            p.Tap(Keys.X);
            p.ToTitle();
        }

        [Fact]
        public void PauseShowsTheVideoAndQuitAsksFirst()
        {
            using Play p = new Play();
            p.ToPlay();
            p.Tap(Keys.Enter);
            Assert.True(p.Get<bool>("Pause"));
            // The video texture must exist with a size of 640 by 360 while paused.
            Assert.Equal(new Point(640, 360), p.Get<Texture2D>("videoTexture").Bounds.Size);
            p.Tap(Keys.A);
            // The player's type is not named here, so its Volume is read through reflection as a
            // boxed float.
            object player = p.Get<object>("player");
            Assert.Equal(0f, player.GetType().GetProperty("Volume").GetValue(player));
            p.Tap(Keys.B);
            Assert.False(p.Get<bool>("Pause"));

            p.Frames(1, Keys.Escape);
            // Escape is held for one frame and must open the quit question with two buttons.
            Assert.Equal("QUIT GAME?", p.Error.Text);
            Assert.Equal(new[] { "Keep Playing", "Return To Title Screen" }, p.Error.Buttons);
            // The box answers with its second button.
            p.Error.Requested = false;
            // The result is a zero-based index into Buttons, so 1 selects "Return To Title
            // Screen"; clearing Requested lets the game take this completed task as its answer.
            p.Error.Result = System.Threading.Tasks.Task.FromResult<int?>(1);
            p.ToTitle();
        }

        [Fact]
        public void TrialStopsAtStage17WithTheUnlockPrompt()
        {
            using Play p = new Play();
            p.ToPlay();
            p.Set("Level", 15);
            p.Set("Stage", 15);
            // Level and Stage both move on to 16 here.
            p.Call("Init_Level");
            p.Tap(Keys.Right);
            // Right leaves the selection on door 0.
            Assert.Equal(0, p.Get<int>("Selected_Door"));
            p.Frames(1, Keys.A);
            // A must not breach; it raises the profile error instead.
            Assert.False(p.Get<bool>("Breached"));
            Assert.StartsWith("A signed in gamer profile is required", p.Error.Text);
        }

        [Fact]
        public void HardcorePlacesPersonsAtRandomWithTheSniperAndNoRules()
        {
            using Play p = new Play();
            p.ToMenu();
            // While hardcore is locked, X must leave the game on the title.
            p.Tap(Keys.X);
            Assert.Equal(state.Title, p.State);
            p.Set("Hardcore_Unlocked", true);
            p.Tap(Keys.X);
            p.Until(() => p.State == state.Play && p.Settled);
            Assert.True(p.Get<bool>("Sniper_Active"));
            Assert.False(p.Get<bool>("Show_Rules"));
            Color[,] grid = p.Get<Color[,]>("Grid");
            List<person> persons = p.Get<List<person>>("Person");
            Assert.True(persons.Count > 2);
            // Persons 0 and 1 are skipped; RulesTests checks them against the roof instead, and
            // every other person must stand on a Grid cell whose red and green are both 255.
            Assert.All(persons.Skip(2), x => Assert.True(grid[(int)x.Grid.X, (int)x.Grid.Y].R == 255 && grid[(int)x.Grid.X, (int)x.Grid.Y].G == 255));
        }

        [Fact]
        public void FullGameScoreIsNamedSortedSavedAndReadBack()
        {
            // Declared outside the try so that the second game can reuse the same save folder.
            string saves;
            // Guide.IsTrialMode is static, so the finally block turns it back on for every later
            // test, even when an assertion fails.
            Microsoft.Xna.Framework.GamerServices.Guide.IsTrialMode = false;
            try
            {
                using Play p = new Play();
                saves = p.Saves;
                p.ToPlay();
                highscore table = p.Get<highscore>("Highscore");
                // Rows 0 and 1 are seeded with 900 and 100 so that a score of 500 must be placed
                // between them.
                table.Score[0].Score = 900;
                table.Score[1].Score = 100;
                p.Set("Score_Target", 500);
                p.Set("Continues", 0);
                p.Call("Init_Lose");
                p.Tap(Keys.X);
                p.ToTitle();
                // The new entry is inserted under the player's name, which moves 100 down to row
                // 2.
                Assert.Equal(new[] { 900, 500, 100 }, table.Score.Take(3).Select(x => x.Score));
                Assert.Equal(Environment.UserName, table.Score[1].Name);
            }
            finally
            {
                Microsoft.Xna.Framework.GamerServices.Guide.IsTrialMode = true;
            }

            using Play again = new Play(saves);
            again.ToMenu();
            score entry = again.Get<highscore>("Highscore").Score[1];
            Assert.Equal((Environment.UserName, 500), (entry.Name, entry.Score));
        }

        [Fact]
        public void BrokenSaveFileGivesFileLoadError()
        {
            using Play p = new Play();
            // The save's folder does not exist yet in a fresh temporary folder, so it is created
            // before the file is written.
            Directory.CreateDirectory(Path.GetDirectoryName(p.Save));
            File.WriteAllText(p.Save, "not a save");
            p.ToTitle();
            p.Tap(Keys.Enter);
            p.Until(() => p.Error.Show);
            Assert.Equal("FILE LOAD ERROR", p.Error.Title);
            // After the load error the game must still be waiting at Press_Start.
            Assert.True(p.Get<bool>("Press_Start"));
        }

        [Fact]
        public void ChangedProfileAndLostStorageRaiseTheirMessages()
        {
            using Play p = new Play();
            p.ToPlay();
            p.Set("Primary_Player_Name", "someone else");
            p.Frames(1);
            // One frame with a different name in Primary_Player_Name must show the sign-in message
            // for that name.
            Assert.Equal("You must Sign In to the Profile 'someone else' to continue", p.Error.Text);

            p.Error.Show = false;
            p.Set("Primary_Player_Name", Environment.UserName);
            // The error is hidden and the name restored first, so only the missing storage device
            // is left for Check_Profile to report.
            p.Set("storagedevice", null);
            p.Call("Check_Profile");
            Assert.Equal("Select Storage Device", p.Error.Title);

            // A guest who signs out leaves the primary pad's slot empty.
            FieldInfo slot = typeof(Microsoft.Xna.Framework.GamerServices.SignedInGamerCollection).GetField("one", BindingFlags.NonPublic | BindingFlags.Instance);
            // Gamer.SignedInGamers is static, so this change reaches every later test until the
            // finally block runs.
            slot.SetValue(Microsoft.Xna.Framework.GamerServices.Gamer.SignedInGamers, null);
            try
            {
                p.Set("Is_Guest", true);
                // Is_Guest and Warned are set before the direct call so that Check_Profile reaches
                // the guest message.
                p.Error.Warned = false;
                p.Call("Check_Profile");
                Assert.StartsWith("GUEST Profiles are NOT supported", p.Error.Text);
            }
            finally
            {
                // This runs even if the assertion fails, because the slot cleared above is shared
                // static state.
                Microsoft.Xna.Framework.GamerServices.Guide.ShowSignIn(1, false);
            }
        }
    }
}
