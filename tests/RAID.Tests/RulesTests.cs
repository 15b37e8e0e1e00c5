/*
 * Checks the game's rules by calling Game1's private methods directly through Play, most of them
 * after ToPlay or ToMenu has started a game. Level building and room-by-room door progress are
 * checked across all 50 levels. The prompt's choice of target, the time bonus and its score cap,
 * and the counting of levels, lives, continues and speed are checked next. Playlist order, fade
 * timing, the high score cutoff and the MyMath helpers come last.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Xna.Framework;
using Xunit;

namespace RAID.Tests
{
    /// <summary>
    /// The rules the game rests on, through its own methods.
    /// </summary>
    public class RulesTests
    {
        [Fact]
        public void EveryLevelBuildsAndOpensRoomByRoomToTheLastDoor()
        {
            using Play p = new Play();
            p.ToPlay();
            for (int level = 0; level < 50; level++)
            {
                // Init_Level steps Level forward by one, so the previous index is set: for level 0
                // that is 49, which must wrap back to 0.
                p.Set("Level", (level + 49) % 50);
                p.Call("Init_Level");
                Assert.Equal(level, p.Get<int>("Level"));
                Color[,] roof = p.Get<Color[,]>("Roof");
                List<person> persons = p.Get<List<person>>("Person");
                Assert.Contains(persons, x => x.Type == person_type.Hostile);
                Assert.True(p.Get<int>("Wall") < 20);
                // Front_Door must sit 16 pixels up and left of the first door's Center.
                Assert.Equal(p.Get<List<door>>("Door")[0].Center - new Vector2(16, 16), p.Get<Vector2>("Front_Door"));

                // Opens rooms until no doors are left, and fails if that takes 10 or more rounds.
                for (int doors = 0; p.Get<List<door>>("Door").Count > 0; doors++)
                {
                    Assert.True(doors < 10);
                    for (int i = 0; i < 2; i++)
                    {
                        // Persons 0 and 1 must always aim at a cell inside the roof grid that is
                        // already white.
                        Vector2 spot = (Vector2)p.Call("Screen_To_Grid", persons[i].Target_Position);
                        Assert.InRange(spot.X, 0, roof.GetLength(0) - 1);
                        Assert.InRange(spot.Y, 0, roof.GetLength(1) - 1);
                        Assert.Equal(Color.White, roof[(int)spot.X, (int)spot.Y]);
                    }
                    p.Call("Clear_Roof");
                    p.Call("Find_Doors");
                    // Place_Swat runs only while doors remain.
                    if (p.Get<List<door>>("Door").Count > 0)
                        p.Call("Place_Swat");
                }
                // Once every door is gone, the whole roof must be white.
                Assert.All(roof.Cast<Color>(), c => Assert.Equal(Color.White, c));
            }
        }

        [Fact]
        public void PromptTargetsTheLastLivePersonInAnOpenRoom()
        {
            using Play p = new Play();
            p.ToPlay();
            List<person> persons = p.Get<List<person>>("Person");
            button prompt = p.Get<button>("Button");
            // Before the roof is cleared there is nothing to target, and SWAT_Wait is reset to
            // SWAT_Wait_Max.
            p.Call("Assign_Buttons", false);
            Assert.True(p.Get<bool>("No_Targets"));
            Assert.Equal(p.Get<int>("SWAT_Wait_Max"), p.Get<int>("SWAT_Wait"));

            p.Call("Clear_Roof");
            p.Call("Assign_Buttons", true);
            // The prompt picks the highest-numbered live person, here index 3, and is placed 16
            // pixels down and right of that person's Position.
            Assert.Equal(3, p.Get<int>("Target"));
            Assert.Equal(persons[3].Position + new Vector2(16, 16), prompt.Position);
            Assert.Equal(prompt.Button, persons[3].Button);
            persons[3].Dead = true;
            p.Call("Assign_Buttons", false);
            // Killing person 3 moves the prompt to 2; making 2 inactive turns the prompt off, so
            // persons 0 and 1 are never targeted.
            Assert.Equal(2, p.Get<int>("Target"));
            persons[2].Active = false;
            p.Call("Assign_Buttons", false);
            Assert.False(prompt.Active);
        }

        [Fact]
        public void LastDoorAddsTheTimeBonusUpToTheScoreCap()
        {
            using Play p = new Play();
            p.ToPlay();
            for (int i = 0; i < 2; i++)
            {
                p.Call("Clear_Roof");
                p.Set("Timer", 600f);
                p.Call("Find_Doors");
            }
            // Score_Target is 50 after two rooms, each cleared with Timer at 600.
            Assert.Equal(50, p.Get<int>("Score_Target"));
            p.Set("Timer", 6000f);
            // A third Find_Doors, with Timer at 6000 but no Clear_Roof first, must leave the score
            // at 50.
            p.Call("Find_Doors");
            Assert.Equal(50, p.Get<int>("Score_Target"));
            p.Set("Score_Target", 999990);
            p.Set("Timer", 0f);
            p.Call("Find_Doors");
            // From 999990 the score must stop at the cap of 999999.
            Assert.Equal(999999, p.Get<int>("Score_Target"));
        }

        [Fact]
        public void NewLevelOrRetryCountsLevelsLivesContinuesAndSpeed()
        {
            using Play p = new Play();
            p.ToPlay();
            // A new game starts with Speed 74 and 5 continues.
            Assert.Equal((74, 5), (p.Get<int>("Speed"), p.Get<int>("Continues")));
            p.Set("Life", 1);
            p.Set("Lose", true);
            // With Lose set and one life left, Init_Level restarts at level 0 and stage 0 with 3
            // lives, at the cost of one continue.
            p.Call("Init_Level");
            Assert.Equal((0, 0, 3, 4), (p.Get<int>("Level"), p.Get<int>("Stage"), p.Get<int>("Life"), p.Get<int>("Continues")));
            p.Call("Init_Level");
            p.Call("Init_Level");
            // Each later call adds one to Level and Stage and takes one from Speed: two calls give
            // 2, 2 and 73.
            Assert.Equal((2, 2, 73), (p.Get<int>("Level"), p.Get<int>("Stage"), p.Get<int>("Speed")));
            p.Set("Level", 49);
            p.Set("Ground", 5);
            // From level 49 the next level wraps to 0 and Ground resets to 0, while Stage goes on
            // counting up to 3.
            p.Call("Init_Level");
            Assert.Equal((0, 0, 3), (p.Get<int>("Level"), p.Get<int>("Ground"), p.Get<int>("Stage")));
        }

        [Fact]
        public void PlaylistStartsWithTrack0ThenEachOtherTrackOnce()
        {
            using Play p = new Play();
            p.Call("Create_Playlist");
            List<string> list = p.Get<List<string>>("Playlist");
            Assert.Equal("track0", list[0]);
            // The other tracks may come in any order, so they are sorted before the comparison.
            Assert.Equal(new[] { "track1", "track2", "track3" }, list.Skip(1).OrderBy(x => x));
        }

        [Fact]
        public void FadeSwitchesStateAtFullBlackButNotDuringASave()
        {
            using Play p = new Play();
            // No frame has run yet, so the state is still Load when the fade begins.
            p.Call("FadeTo", state.MIROVIA);
            p.Set("SaveGameRequested", 1);
            p.Call("FadeScreen");
            // While a save is requested, the fade does not advance.
            Assert.Equal(0, p.Get<int>("Fade"));
            p.Set("SaveGameRequested", 0);
            for (int i = 0; i < 16; i++)
                p.Call("FadeScreen");
            // Sixteen steps still leave the old state, and the seventeenth switches to the target.
            Assert.Equal(state.Load, p.State);
            p.Call("FadeScreen");
            Assert.Equal(state.MIROVIA, p.State);
            Assert.Equal(16, p.Get<mirovia>("MIROVIA").Image);
            // After the switch the gallery starts on image 16, and the fade is set to 240 with a
            // target of 0.
            Assert.Equal((240, 0), (p.Get<int>("Fade"), p.Get<int>("FadeTarget")));
        }

        [Fact]
        public void ScoreThatDoesNotBeatTheLastRowIsNotEntered()
        {
            using Play p = new Play();
            p.ToMenu();
            highscore table = p.Get<highscore>("Highscore");
            table.Score[9].Score = 50;
            // A score equal to the last row's score does not beat it.
            p.Set("Score", 50);
            p.Call("Highscores_Name_Entry");
            Assert.Equal("........", table.Score[9].Name);
            Assert.Equal(0, p.Get<int>("SaveGameRequested"));
            // No save is requested, and FadeTarget is set to 255 instead.
            Assert.Equal(255, p.Get<int>("FadeTarget"));
        }

        [Fact]
        public void MyMathHelpers()
        {
            HashSet<int> seen = new HashSet<int>();
            // Two hundred draws must produce 0, 1 and 2, so the upper bound of GetRandomInteger is
            // included.
            for (int i = 0; i < 200; i++)
                seen.Add(MyMath.GetRandomInteger(0, 2));
            Assert.Equal(new[] { 0, 1, 2 }, seen.OrderBy(x => x));

            Vector2 v = Vector2.Normalize(new Vector2(3, -4));
            Vector2 back = MyMath.GetVector(MyMath.GetAngle(v));
            Assert.Equal(v.X, back.X, 4);
            Assert.Equal(v.Y, back.Y, 4);
            // GetAngle and GetVector must round-trip a unit vector to four places, and (1, 0) maps
            // to π/2.
            Assert.Equal(MathHelper.PiOver2, MyMath.GetAngle(new Vector2(1, 0)), 4);

            // WrapAngle360 maps -30 to 330 and 360 to 0.
            Assert.Equal((330f, 0f), (MyMath.WrapAngle360(-30), MyMath.WrapAngle360(360)));
            // From 170 to -170 degrees the short way is up through 180, 15 degrees a step.
            Assert.Equal(MathHelper.ToRadians(-175), MyMath.Turn(MathHelper.ToRadians(170), MathHelper.ToRadians(-170), MathHelper.ToRadians(15)), 4);
        }
    }
}
