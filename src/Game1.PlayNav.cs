/*
 * Runs one call's worth of gameplay input and simulation for the primary controller. Each call
 * reads the pad once and handles pause and music-volume toggling. It then takes one of three
 * paths: the end-of-round score tally, the pre-breach phase of choosing a door and placing the
 * sniper, or the breach itself, which steps Breach_Stage upward while sniper shots and button
 * prompts resolve targets. Shared effects such as animations, particles, counters, shake and audio
 * ducking then advance, and Back can raise the quit prompt in any state. Press latches such as
 * A_Pressed make each button act once per press and are shared by all of these paths.
 */
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;

namespace RAID;

public partial class Game1 : Game
{
    /// <summary>
    /// Every counter here moves by one per call, so all durations below are counted in calls to
    /// this method.
    /// </summary>
    private void Play_Nav()
    {
        // Control is read once and reused by every branch below, so all decisions in one call see
        // the same pad snapshot.
        Control = GamePad.GetState((PlayerIndex)Primary_Pad);

        // The disconnect message is raised only when a profile is signed in at Primary_Pad, and
        // the check repeats on each call while the pad stays disconnected.
        if (!Control.IsConnected &&
        SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad] != null)
            Error_Call((PlayerIndex)Primary_Pad, "CONTROLLER " + (Primary_Pad + 1) + " DISCONNECTED", "Your Xbox 360 Controller has become disconnected!", ["Ok"], MessageBoxIcon.Alert);

        if (!Pause)
        {
            // Start_Pressed is the edge latch for Start and clears only on release, so holding
            // Start acts once.
            if (Control.Buttons.Start == ButtonState.Released)
                Start_Pressed = false;

            // Setting Start_Pressed here keeps the same press from also satisfying the resume test
            // in the paused branch on the next call.
            if (Control.Buttons.Start == ButtonState.Pressed && !Start_Pressed)
            {
                Pause_Game();

                MySoundBank.PlayCue("click");

                player.Play(Ranger);

                Start_Pressed = true;
            }
        }
        else
        {
            // While paused, releases are tracked for Start, B and A so that each acts once per
            // press.
            if (Control.Buttons.Start == ButtonState.Released)
                Start_Pressed = false;

            if (Control.Buttons.B == ButtonState.Released)
                B_Pressed = false;

            if (Control.Buttons.A == ButtonState.Released)
                A_Pressed = false;

            if (Control.Buttons.Start == ButtonState.Pressed  ||
                Control.Buttons.B     == ButtonState.Pressed)
            {
                // Either Start or B resumes, but only when both latches are clear, so holding the
                // other button blocks the resume. Both latches are then set so that neither can
                // act again until released.
                if (!Start_Pressed && !B_Pressed)
                {
                    UnPause_Game();

                    MySoundBank.PlayCue("click");

                    Start_Pressed = true;
                    B_Pressed = true;
                }
            }
            else
                if (Control.Buttons.A == ButtonState.Pressed)
                {
                    // A toggles music volume between 0 and 1, and any volume other than exactly 1
                    // becomes 1. Because of the else, A is ignored while Start or B is down.
                    if (!A_Pressed)
                    {
                        if (player.Volume == 1)
                            player.Volume = 0;
                        else
                            player.Volume = 1;
                        
                        MySoundBank.PlayCue("click");
                        
                        A_Pressed = true;
                    }
                }

            // Pause_Counter wraps after 30 and so cycles through 31 values while paused; the trial
            // screen below cycles it the same way.
            Pause_Counter++;
            if (Pause_Counter > 30)
                Pause_Counter = 0;
        }

        // Pause is tested again instead of using else, so if Pause_Game or UnPause_Game changed it
        // above, the new value already governs the simulation in this call.
        if (!Pause)
        {
            // No doors left or Lose being set switches to end-of-round handling; the door and
            // breach logic runs only while doors remain and the round is not lost.
            if (Door.Count == 0 || Lose)
            {
                // While End_Level_Wait is set the player can skip the tally, using A on a win and
                // X on a loss.
                if (End_Level_Wait)
                {
                    if (!Lose)
                    {
                        if (Control.Buttons.A == ButtonState.Released)
                            A_Pressed = false;

                        // A acts only on a fresh press, using the same latch as the rest of play.
                        if (Control.Buttons.A == ButtonState.Pressed)
                        {
                            if (!A_Pressed)
                            {
                                // Setting Score to Score_Target finishes the tally at once, so the
                                // counting below finds nothing left to add; clearing
                                // End_Level_Wait lets the next call choose the following screen.
                                Score      = Score_Target;

                                End_Level_Wait = false;

                                MySoundBank.PlayCue("click");

                                A_Pressed = true;
                            }
                        }
                    }
                    else
                    {
                        if (Control.Buttons.X == ButtonState.Released)
                            X_Pressed = false;

                        // After a loss, X does the same job as A does after a win, with its own
                        // latch.
                        if (Control.Buttons.X == ButtonState.Pressed)
                        {
                            if (!X_Pressed)
                            {
                                Score      = Score_Target;

                                End_Level_Wait = false;

                                MySoundBank.PlayCue("click");

                                X_Pressed = true;
                            }
                        }
                    }
                }
                else
                {
                    // Once the wait is over the next screen is chosen. A loss with no continues
                    // goes to name entry, or to the title in trial mode, and every other case
                    // fades to state.Play. FadeTo is reached on each call while End_Level_Wait
                    // stays false.
                    if (Lose && Continues == 0)
                    {
                        if (!Guide.IsTrialMode)
                            Highscores_Name_Entry();
                        else
                            FadeTo(state.Title);
                    }
                    else
                        FadeTo(state.Play);
                }

                // The tally runs on a win, or on a loss only after Lose_Counter has reached 0.
                if (!Lose || (Lose && Lose_Counter == 0))
                {
                    // Score steps every third call, as Score_Counter goes 1, 2, 3 and then resets.
                    Score_Counter++;
                    if (Score_Counter > 2)
                    {
                        Score_Counter = 0;
            
                        // Score_Inc grows by one per step so the count speeds up, and overshoot is
                        // clamped. Example: Score 0, target 10, Score_Inc 1 gives 1, 3, 6, 10.
                        if (Score < Score_Target)
                        {
                            Score += Score_Inc;
                
                            if (Score > Score_Target)
                                Score = Score_Target;

                            Score_Inc++;

                            MySoundBank.PlayCue("score");
                        }
                    }

                    // Win_Counter counts down alongside the tally and stops at 0.
                    if (Win_Counter > 0)
                        Win_Counter--;
                }
                
                // Lose_Counter falls by 2 per call above 120 and by 1 at or below it. Example:
                // from 200 it reaches 120 after 40 calls and 0 after 120 more.
                if (Lose && Lose_Counter > 0)
                {
                    if (Lose_Counter > 120)
                        Lose_Counter-=2;
                    else
                        Lose_Counter--;

                    // At 120 the drug list is emptied.
                    if (Lose_Counter == 120)
                        Drug = new List<drug>();

                    // Reaching 0 plays one of the unarmed-shot cues and, through the condition
                    // above, releases the score tally.
                    if (Lose_Counter == 0)
                        MySoundBank.PlayCue("Raid_ShotUnarmed0" + MyMath.GetRandomInteger(1, 5));
                }
            }
            else
            {
                // Before the breach, the trial prompt, Show_Rules and Place_Sniper each take input
                // ahead of door selection, and the two officers keep gliding toward their targets.
                if (!Breached)
                {
                    // Move_Pressed clears only when the whole D-pad is released and the left stick
                    // is exactly centred, so one push moves the selection by exactly one door.
                    if (Control.DPad.Left  == ButtonState.Released &&
                        Control.DPad.Right == ButtonState.Released &&
                        Control.DPad.Up    == ButtonState.Released &&
                        Control.DPad.Down  == ButtonState.Released &&
                        Control.ThumbSticks.Left == Vector2.Zero
                        )
                            Move_Pressed = false;

                    if (Control.Buttons.A == ButtonState.Released)
                        A_Pressed = false;

                    if (Control.Buttons.B == ButtonState.Released)
                        B_Pressed = false;

                    if (Control.Buttons.X == ButtonState.Released)
                        X_Pressed = false;

                    // At the trial level, A opens the purchase screen for a profile signed in to
                    // LIVE with purchase rights and otherwise shows an explanatory message. Normal
                    // play input is skipped here.
                    if (Guide.IsTrialMode && Stage == Trial_Level)
                    {
                        if (Control.Buttons.A == ButtonState.Pressed)
                        {
                            if (!A_Pressed)
                            {
                                if (SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad]                      != null &&
                                    SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad].IsSignedInToLive     == true &&
                                    SignedInGamer.SignedInGamers[(PlayerIndex)Primary_Pad].Privileges.AllowPurchaseContent)
                                    Guide.ShowMarketplace((PlayerIndex)Primary_Pad);
                                else
                                    Error_Call((PlayerIndex)Primary_Pad, "MESSAGE FOR PLAYER " + (Primary_Pad + 1),
                                    "A signed in gamer profile is required to unlock the full game.  A LIVE profile is also required.  There are no profiles currently signed in, or the profile is not signed in to LIVE.",
                                    ["Ok"], MessageBoxIcon.Alert);

                                MySoundBank.PlayCue("click");

                                A_Pressed = true;
                            }
                        }

                        // The counter cycles 0 to 30 here as it does while paused.
                        Pause_Counter++;
                        if (Pause_Counter > 30)
                            Pause_Counter = 0;
                    }
                    else
                    {
                        // While the rules are shown, only B is handled, and it closes them.
                        if (Show_Rules)
                        {
                            if (Control.Buttons.B == ButtonState.Pressed)
                            {
                                if (!B_Pressed)
                                {
                                    Show_Rules = false;

                                    MySoundBank.PlayCue("click");

                                    B_Pressed = true;
                                }
                            }
                        }
                        else
                            if (Place_Sniper)
                            {
                                // The sniper marker moves up to 10 pixels per call at full stick
                                // deflection. Y is negated because stick up is positive while
                                // screen Y grows downward.
                                Sniper_Position += new Vector2(Control.ThumbSticks.Left.X, -Control.ThumbSticks.Left.Y) * 10;

                                // The marker is clamped to the level area centred on (640, 360),
                                // one cell in from each edge of the level image. Example: a
                                // 22-pixel-wide image with Grid_Size 40 allows X from 240 to 1040.
                                Sniper_Position = new Vector2(MathHelper.Clamp(Sniper_Position.X,
                                640 - (image_levels[Level, 0].Width  - 2) * Grid_Size / 2,
                                640 + (image_levels[Level, 0].Width  - 2) * Grid_Size / 2),
                                    MathHelper.Clamp(Sniper_Position.Y,
                                360 - (image_levels[Level, 0].Height - 2) * Grid_Size / 2,
                                360 + (image_levels[Level, 0].Height - 2) * Grid_Size / 2)
                                    );

                                // X confirms the position and ends sniper placement.
                                if (Control.Buttons.X == ButtonState.Pressed)
                                {
                                    if (!X_Pressed)
                                    {
                                        Place_Sniper = false;

                                        MySoundBank.PlayCue("sniper_position");

                                        X_Pressed = true;
                                    }
                                }

                            }   // Place_Sniper
                        else
                        {
                            // Left, Up, or the stick pushed left or up steps to the previous door.
                            if (Control.DPad.Left    == ButtonState.Pressed ||
                                Control.DPad.Up      == ButtonState.Pressed ||
                                Control.ThumbSticks.Left.X  <  0            ||
                                Control.ThumbSticks.Left.Y  >  0)
                            {
                                // The selection wraps from 0 to Door.Count - 1; with 3 doors, 0
                                // becomes 2. Place_Swat is then called for the new door.
                                if (!Move_Pressed && Door.Count > 0)
                                {
                                    Selected_Door--;
                                    if (Selected_Door < 0)
                                        Selected_Door = Door.Count - 1;

                                    Place_Swat();

                                    Move_Pressed = true;
                                }
                            }
                            else
                            if (Control.DPad.Right   == ButtonState.Pressed ||
                                Control.DPad.Down    == ButtonState.Pressed ||
                                Control.ThumbSticks.Left.X  >  0            ||
                                Control.ThumbSticks.Left.Y  <  0)
                            {
                                if (!Move_Pressed && Door.Count > 0)
                                {
                                    // Right, Down, or the stick pushed right or down steps
                                    // forward, and reaching Door.Count wraps back to 0.
                                    Selected_Door++;
                                    if (Selected_Door == Door.Count)
                                        Selected_Door = 0;

                                    Place_Swat();

                                    Move_Pressed = true;
                                }
                            }
                            else
                            if (Control.Buttons.A == ButtonState.Pressed)
                            {
                                // A starts the breach only once the lead officer is within 10
                                // units of Target_Position, so it cannot act while he is still
                                // gliding to a newly chosen door.
                                if (!A_Pressed && Vector2.Distance(Person[0].Position, Person[0].Target_Position) < 10)
                                {
                                    if (Door.Count == 0)
                                        FadeTo(state.Play);
                                    else
                                    {
                                        // The breach sequence starts over at stage 0 with a fresh
                                        // counter; the stage blocks below advance it on later
                                        // calls.
                                        Breached = true;
                                        Breach_Stage = 0;
                                        Breach_Counter = 0;

                                        // With music off there is no countdown, so the entering
                                        // cue can play at once. Otherwise stage 0 plays it when
                                        // Music_Countdown reaches 0. It plays here only while the
                                        // timer has not yet started.
                                        if (!Music_Is_On)
                                            Music_Countdown = 0;

                                        if (!Start_Timer && Music_Countdown == 0)
                                            MySoundBank.PlayCue("Raid_EnteringCops0" + MyMath.GetRandomInteger(1, 7));

                                        // From now on Timer counts up on each unpaused call, and
                                        // Play_Music runs on every call.
                                        Start_Timer = true;

                                        Music_Start = true;
                                    }

                                    A_Pressed = true;
                                }
                            }
                        }
                    }

                    // Persons 0 and 1 close a tenth of the remaining gap each call. Example: from
                    // 100 units away the gap goes 90, 81, and so on, and drops under 10 after 22
                    // calls, which is when A above is accepted.
                    for (int i = 0; i < 2; i++)
                        Person[i].Position += (Person[i].Target_Position - Person[i].Position) / 10;
                }
                else
                {
                    // The sniper fires at Sniper_Targets[0], only after the breach has begun, and
                    // at most once per Bullet_Counter_Max calls, since Bullet_Counter must have
                    // run down to 0.
                    if (Sniper_Active && Sniper_Targets.Count > 0)
                        if (Breach_Stage > 0)
                            if (Bullet_Counter == 0)
                            {
                                // When windows exist, the shot comes through the window whose
                                // Center is nearest the target.
                                if (Windows.Count > 0)
                                {
                                    int i = 0;
                                    // The search starts at 1280, so if no window is nearer than
                                    // that, window 0 is used.
                                    float distance = 1280;

                                    for (int j = 0; j < Windows.Count; j++)
                                    {
                                        if (Vector2.Distance(Windows[j].Center, Person[Sniper_Targets[0]].Position) < distance)
                                        {
                                            distance = Vector2.Distance(Windows[j].Center, Person[Sniper_Targets[0]].Position);
                                            i = j;
                                        }
                                    }

                                    // An intact window throws 50 glass fragments spread by
                                    // MyMath.Lerp(-45, 45) degrees around the line from window to
                                    // target. Cues with the _s suffix play while further targets
                                    // remain, and the last target adds sniper_kill.
                                    if (Windows[i].Active)
                                    {
                                        for (int j = 0; j < 50; j++)
                                        {
                                            Vector2 d = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Windows[i].Center, Person[Sniper_Targets[0]].Position))) + MyMath.Lerp(-45, 45)));

                                            Shrap.Add(new shrap(image_glass, Windows[i].Center, d * MyMath.Lerp(1, 10), Color.SkyBlue));
                                        }

                                        if (Sniper_Targets.Count > 1)
                                            MySoundBank.PlayCue("sniper_s");
                                        else
                                        {
                                            MySoundBank.PlayCue("sniper");
                                            MySoundBank.PlayCue("sniper_kill");
                                        }
                                    }
                                    else
                                    {
                                        // A window already broken gives no glass and uses the
                                        // second pair of cues.
                                        if (Sniper_Targets.Count > 1)
                                            MySoundBank.PlayCue("sniper_s2");
                                        else
                                        {
                                            MySoundBank.PlayCue("sniper2");
                                            MySoundBank.PlayCue("sniper_kill");
                                        }
                                    }

                                    // The window is marked broken after the shot, so any later
                                    // shot through it takes the no-glass branch.
                                    Windows[i].Active = false;

                                    // Bullet_Position and Bullet_Rotation record the shot, and
                                    // Bullet_Counter starts the cooldown that gates the next one.
                                    Person[Sniper_Targets[0]].Rotation = MyMath.GetAngle(MyMath.PointTo(Person[Sniper_Targets[0]].Position + Center, Person[0].Position));

                                    Bullet_Counter = Bullet_Counter_Max;
                                    Bullet_Position = Person[Sniper_Targets[0]].Position;
                                    Bullet_Rotation = MyMath.GetAngle(MyMath.PointTo(Windows[i].Center, Person[Sniper_Targets[0]].Position + Center));

                                    // Blood bursts from the body point, offset from the target by
                                    // Spray_Angle and Spray_Distance around its rotation, and
                                    // flies along the window-to-target direction.
                                    for (int j = 0; j < 50; j++)
                                    {
                                        Vector2 d = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Windows[i].Center, Person[Sniper_Targets[0]].Position + Center))) + MyMath.Lerp(-45, 45)));

                                        Shrap.Add(new shrap(image_blood,
                                            Person[Sniper_Targets[0]].Position + Center + MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance,
                                            d * MyMath.Lerp(1, 40),
                                            new Color(128, 0, 0)));
                                    }

                                    Vector2 position = Person[Sniper_Targets[0]].Position + Center +
                                        MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance;

                                    // The spray is given the angle from that body point toward the
                                    // window.
                                    Spray.Add(new spray(position, MyMath.GetAngle(MyMath.PointTo(position, Windows[i].Center))));
                                }
                                else
                                {
                                    // With no windows, the bullet gets a random direction.
                                    Person[Sniper_Targets[0]].Rotation = MyMath.GetAngle(MyMath.PointTo(Person[Sniper_Targets[0]].Position + Center, Person[0].Position));

                                    Bullet_Counter = Bullet_Counter_Max;
                                    Bullet_Position = Person[Sniper_Targets[0]].Position + Center +
                                        MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance;
                                    Bullet_Rotation = MathHelper.ToRadians(MyMath.GetRandomInteger(0, 359));

                                    for (int j = 0; j < 50; j++)
                                    {
                                        // Blood flies opposite Bullet_Rotation, spread by
                                        // Lerp(-45, 45) degrees, and the spray below is turned 180
                                        // degrees from it to match.
                                        Vector2 d = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(Bullet_Rotation) + 180 + MyMath.Lerp(-45,45)));

                                        Shrap.Add(new shrap(image_blood,
                                            Person[Sniper_Targets[0]].Position + Center + MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance,
                                            d * MyMath.Lerp(1, 40),
                                            new Color(128, 0, 0)));
                                    }

                                    Vector2 position = Person[Sniper_Targets[0]].Position + Center + 
                                        MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance;

                                    Spray.Add(new spray(position, Bullet_Rotation + MathHelper.ToRadians(180)));

                                    if (Sniper_Targets.Count > 1)
                                        MySoundBank.PlayCue("sniper_s2");
                                    else
                                    {
                                        MySoundBank.PlayCue("sniper2");
                                        MySoundBank.PlayCue("sniper_kill");
                                    }
                                }

                                // Whichever branch ran, the target is now dead and flagged as
                                // sniped.
                                Person[Sniper_Targets[0]].Dead = true;
                                Person[Sniper_Targets[0]].Rotation = MyMath.GetAngle(MyMath.PointTo(Person[Sniper_Targets[0]].Position, Person[0].Position));

                                Person[Sniper_Targets[0]].Was_Sniped = true;
                                // Counter is set to Anim_Speed so the dead-person loop below,
                                // which increments before comparing, advances the body's frame on
                                // this same call.
                                Person[Sniper_Targets[0]].Counter = Person[Sniper_Targets[0]].Anim_Speed;

                                // A drug item is spawned at the body point. Its second point sits
                                // at X 480, half a cell plus half the drug image below the top
                                // edge of the level area, and Drug_Move advances it.
                                Drug.Add(new drug(
                                    Person[Sniper_Targets[0]].Position + Center + MyMath.GetVector(Person[Sniper_Targets[0]].Rotation + MathHelper.ToRadians(Person[Sniper_Targets[0]].Spray_Angle)) * Person[Sniper_Targets[0]].Spray_Distance,
                                    new Vector2(
                                        480,
                                        360 - image_levels[Level, 0].Height * Grid_Size / 2 + image_drug[0].Height / 2 + Grid_Size / 2),
                                    3));

                                // The screen flash lasts 10 calls.
                                Screen_Flash = 10;

                                Assign_Buttons(false);

                                // Find_Sniper_Targets is called again so that the next shot uses
                                // whatever it leaves first in Sniper_Targets.
                                Find_Sniper_Targets();
                            }

                    // Stage 0 first waits out any music countdown, then animates Person[1] one
                    // frame every 3 calls.
                    if (Breach_Stage == 0)
                    {
                        if (Music_Countdown > 0)
                        {
                            // The entering cue waits for the countdown so it plays exactly when it
                            // reaches 0.
                            Music_Countdown--;

                            if (Music_Countdown == 0)
                                MySoundBank.PlayCue("Raid_EnteringCops0" + MyMath.GetRandomInteger(1, 7));
                        }
                        else
                        {
                            Breach_Counter++;
                            if (Breach_Counter >= 3)
                            {
                                Breach_Counter = 0;

                                Person[1].Frame++;
                                // Passing frame 5 clamps the frame and opens stage 1; from frame 0
                                // this takes 18 calls.
                                if (Person[1].Frame > 5)
                                {
                                    Person[1].Frame = 5;

                                    // Entering stage 1 runs the breach effects once: the roof is
                                    // cleared, sniper targets are found if the sniper is active,
                                    // buttons are assigned and a 10-call shake begins.
                                    Breach_Stage = 1;

                                    Clear_Roof();

                                    if (Sniper_Active)
                                        Find_Sniper_Targets();

                                    Assign_Buttons(true);

                                    Shake_Counter = 10;

                                    // When Side_A and Side_B share X, the door runs vertically, so
                                    // the broken panel flies horizontally at 10 units per call
                                    // away from Person[1]'s side, at rotation 90. Otherwise it
                                    // flies vertically at rotation 0. The panel starts half a cell
                                    // past Side_A, centred between the two sides.
                                    if (Door[Selected_Door].Side_A.X == Door[Selected_Door].Side_B.X)
                                    {
                                        if (Person[1].Position.X < Door[Selected_Door].Side_A.X)
                                            Door_Broke = new door_broke(new Vector2(Door[Selected_Door].Side_A.X + Grid_Size / 2, (Door[Selected_Door].Side_A.Y + Door[Selected_Door].Side_B.Y) / 2 + Grid_Size / 2), new Vector2(10, 0), 90);
                                        else
                                            Door_Broke = new door_broke(new Vector2(Door[Selected_Door].Side_A.X + Grid_Size / 2, (Door[Selected_Door].Side_A.Y + Door[Selected_Door].Side_B.Y) / 2 + Grid_Size / 2), new Vector2(-10, 0), 90);
                                    }
                                    else
                                    {
                                        if (Person[1].Position.Y < Door[Selected_Door].Side_A.Y)
                                            Door_Broke = new door_broke(new Vector2((Door[Selected_Door].Side_A.X + Door[Selected_Door].Side_B.X) / 2 + Grid_Size / 2, Door[Selected_Door].Side_A.Y + Grid_Size / 2), new Vector2(0, 10), 0);
                                        else
                                            Door_Broke = new door_broke(new Vector2((Door[Selected_Door].Side_A.X + Door[Selected_Door].Side_B.X) / 2 + Grid_Size / 2, Door[Selected_Door].Side_A.Y + Grid_Size / 2), new Vector2(0, -10), 0);
                                    }

                                    // The count covers active, living persons from index 2 up
                                    // whose Roof cell is Color.White after Clear_Roof. Indices 0
                                    // and 1 are the officers moved above.
                                    int dialog_hostile = 0;
                                    int dialog_bystander = 0;

                                    for (int i = 2; i < Person.Count; i++)
                                    {
                                        Vector2 grid = Screen_To_Grid(Person[i].Position);
                                        if (Roof[(int)grid.X, (int)grid.Y] == Color.White)
                                            if (Person[i].Active && !Person[i].Dead)
                                                if (Person[i].Type == person_type.Hostile)
                                                    dialog_hostile++;
                                                else
                                                    dialog_bystander++;
                                    }

                                    // Dialogue plays only when GetRandomInteger(0, 2) returns 0.
                                    // With both kinds present, a second roll picks the criminals
                                    // line or the unarmed line, and with neither present nothing
                                    // plays.
                                    if (MyMath.GetRandomInteger(0, 2) == 0)
                                    {
                                        if (dialog_hostile > 0 && dialog_bystander > 0)
                                        {
                                            if (MyMath.GetRandomInteger(0, 1) == 0)
                                                MySoundBank.PlayCue("Raid_Criminals0" + MyMath.GetRandomInteger(1, 5));
                                            else
                                                MySoundBank.PlayCue("Raid_Unarmed0" + MyMath.GetRandomInteger(1, 5));
                                        }
                                        else
                                            if (dialog_hostile > 0)
                                                MySoundBank.PlayCue("Raid_Criminals0" + MyMath.GetRandomInteger(1, 5));
                                            else
                                                if (dialog_bystander > 0)
                                                    MySoundBank.PlayCue("Raid_Unarmed0" + MyMath.GetRandomInteger(1, 5));
                                    }

                                    // The breach cue plays whether or not dialogue did.
                                    MySoundBank.PlayCue("breach");
                                }
                            }
                        }
                    }

                    // Stage 1 winds Person[1] back one frame every 3 calls, and passing frame 0
                    // enters stage 2.
                    if (Breach_Stage == 1)
                    {
                        Breach_Counter++;
                        if (Breach_Counter >= 3)
                        {
                            Breach_Counter = 0;

                            Person[1].Frame--;
                            if (Person[1].Frame < 0)
                            {
                                Person[1].Frame = 0;

                                Breach_Stage = 2;

                                // lockload plays only on the first breach, while First_Breach is
                                // still set.
                                if (First_Breach)
                                {
                                    First_Breach = false;

                                    MySoundBank.PlayCue("lockload");
                                }
                            }
                        }
                    }

                    // Stage 2 slides the lead officer along the door line at 3 units per call for
                    // Grid_Size * 1.5 / 3 calls, 1.5 cells in all. Door orientation and
                    // Person[1]'s side pick the direction. Example: Grid_Size 30 gives 15 calls
                    // and 45 units.
                    if (Breach_Stage == 2)
                    {
                        if (Door[Selected_Door].Side_A.X == Door[Selected_Door].Side_B.X)
                        {
                            if (Person[1].Position.X < Door[Selected_Door].Side_A.X)
                                Person[0].Position.Y -= 3;
                            else
                                Person[0].Position.Y += 3;

                            Breach_Counter++;
                            if (Breach_Counter >= Grid_Size * 1.5 / 3)
                            {
                                Breach_Stage = 3;
                                Breach_Counter = 0;
                            }
                        }
                        else
                        {
                            if (Person[1].Position.Y < Door[Selected_Door].Side_A.Y)
                                Person[0].Position.X += 3;
                            else
                                Person[0].Position.X -= 3;

                            Breach_Counter++;
                            if (Breach_Counter >= Grid_Size * 1.5 / 3)
                            {
                                Breach_Stage = 3;
                                Breach_Counter = 0;
                            }
                        }
                    }

                    // Stage 3 moves him through the doorway, away from Person[1]'s side, for
                    // Grid_Size / 3 calls, one cell in all. Example: Grid_Size 30 gives 10 calls
                    // and 30 units.
                    if (Breach_Stage == 3)
                    {
                        if (Door[Selected_Door].Side_A.X == Door[Selected_Door].Side_B.X)
                        {
                            if (Person[1].Position.X < Door[Selected_Door].Side_A.X)
                                Person[0].Position.X += 3;
                            else
                                Person[0].Position.X -= 3;

                            Breach_Counter++;
                            if (Breach_Counter == Grid_Size / 3)
                            {
                                Breach_Stage = 4;
                                Breach_Counter = 0;
                            }
                        }
                        else
                        {
                            if (Person[1].Position.Y < Door[Selected_Door].Side_A.Y)
                                Person[0].Position.Y += 3;
                            else
                                Person[0].Position.Y -= 3;

                            Breach_Counter++;
                            if (Breach_Counter == Grid_Size / 3)
                            {
                                Breach_Stage = 4;
                                Breach_Counter = 0;
                            }
                        }
                    }

                    // Target resolution runs only once the sniper has no targets left, so sniper
                    // shots finish before any prompt or return fire.
                    if (Sniper_Targets.Count == 0)
                    {
                        if (Breach_Stage > 0)
                        {
                            if (!No_Targets)
                            {
                                // Cheap_Shot stops the target's clock and is cleared once the
                                // officer's Time is full again, so a hostile that fired while the
                                // officer was recovering waits until he is ready.
                                if (Person[0].Time == Person[0].Time_Max)
                                    Person[Target].Cheap_Shot = false;

                                if (!Person[Target].Cheap_Shot)
                                    Person[Target].Time++;

                                // When the target's Time reaches Time_Max it acts. A hostile fires
                                // and costs one Life, while a bystander is simply marked dead and
                                // the buttons are cleared.
                                if (Person[Target].Time >= Person[Target].Time_Max)
                                {
                                    Person[Target].Time = 0;

                                    Person[Target].Shot_Gun = true;

                                    if (Person[Target].Type == person_type.Hostile)
                                    {
                                        // Cheap_Shot is set only when the officer is still
                                        // recovering, which holds back this hostile's next shot
                                        // until his Time refills.
                                        if (Person[0].Time != Person[0].Time_Max)
                                            Person[Target].Cheap_Shot = true;

                                        Life--;
                                        if (Life <= 0)
                                        {
                                            // At zero Life the loss starts. The running radio cue
                                            // is stopped at once and replaced by a new
                                            // officer_down cue from GetCue, because an XACT cue
                                            // cannot be played again once stopped.
                                            Init_Lose();

                                            Type_Of_GameOver = type_of_gameover.YouDied;

                                            Radio.Stop(AudioStopOptions.Immediate);
                                            Radio = MySoundBank.GetCue("officer_down");
                                            Radio.Play();
                                        }

                                        // Muzzle flash, button flash and recoil start at their
                                        // maximums and count down at the end of each call.
                                        Person[Target].Flash = Person[Target].Flash_Max;
                                        Person[Target].Flash_Rotation = MathHelper.ToRadians(MyMath.GetRandomInteger(0, 359));

                                        Button.Flash = Button.Flash_Max;

                                        Person[Target].Recoil = Person[Target].Recoil_Max;

                                        // Ten blood fragments burst from the lead officer, spread
                                        // around the line from the shooter toward him.
                                        for (int i = 0; i < 10; i++)
                                        {
                                            Vector2 d = MyMath.GetVector(MathHelper.ToRadians(MathHelper.ToDegrees(MyMath.GetAngle(MyMath.PointTo(Person[Target].Position, Person[0].Position))) + MyMath.Lerp(-45, 45)));

                                            Shrap.Add(new shrap(image_blood,
                                                Person[0].Position + Center,
                                                d * MyMath.Lerp(1, 40),
                                                new Color(128, 0, 0)));
                                        }

                                        MySoundBank.PlayCue(Person[Target].Gun_Sound);
                                    }
                                    else
                                    {
                                        // A bystander reaching its limit is marked dead without
                                        // costing Life.
                                        Person[Target].Dead = true;

                                        Assign_Buttons(false);
                                    }
                                }
                            }
                            else
                            {
                                // With no targets left, SWAT_Wait counts down. At zero the clear
                                // cue plays if Hostile_Shot reached 2, the next door is set up and
                                // the hostile count resets.
                                if (SWAT_Wait > 0)
                                {
                                    SWAT_Wait--;

                                    if (SWAT_Wait <= 0)
                                    {
                                        if (Hostile_Shot >= 2)
                                            MySoundBank.PlayCue("clear");

                                        New_Door();

                                        Hostile_Shot = 0;
                                    }
                                }   // SWAT_Wait > 0
                            }   // !No_Targets
                        }   // Breach_Stage > 0

                        // Button input is read only in stages 1 to 4 and only when the officer's
                        // Time is full. After a wrong press, nothing registers until Time has
                        // counted back up to Time_Max.
                        if (Breach_Stage > 0 && Breach_Stage < 5)
                            if (!No_Targets)
                                if (Person[0].Time == Person[0].Time_Max)
                                {
                                    // These releases are tracked only while input is open, so a
                                    // button held through recovery still counts as held when input
                                    // reopens.
                                    if (Control.Buttons.A == ButtonState.Released)
                                        A_Pressed = false;

                                    if (Control.Buttons.B == ButtonState.Released)
                                        B_Pressed = false;

                                    if (Control.Buttons.X == ButtonState.Released)
                                        X_Pressed = false;

                                    if (Control.Buttons.Y == ButtonState.Released)
                                        Y_Pressed = false;

                                    // Only one button acts per call, checked in the order A, B, X,
                                    // Y. The button matching Button.Button (0 for A up to 3 for Y)
                                    // shoots Person[Button.Person] through the hostile or
                                    // bystander routine.
                                    if (Control.Buttons.A == ButtonState.Pressed)
                                    {
                                        if (!A_Pressed)
                                        {
                                            if (Button.Button == 0)
                                            {
                                                if (Person[Button.Person].Type == person_type.Hostile)
                                                    Shoot_Hostile();
                                                else
                                                    Shoot_Bystander();
                                            }
                                            else
                                                Person[0].Time = 0;

                                            // SWAT_Common_Shoot runs on every accepted press,
                                            // right or wrong.
                                            SWAT_Common_Shoot();

                                            A_Pressed = true;
                                        }
                                    }
                                    else
                                        if (Control.Buttons.B == ButtonState.Pressed)
                                        {
                                            if (!B_Pressed)
                                            {
                                                // Same rule as A, matching Button.Button 1.
                                                if (Button.Button == 1)
                                                {
                                                    if (Person[Button.Person].Type == person_type.Hostile)
                                                        Shoot_Hostile();
                                                    else
                                                        Shoot_Bystander();
                                                }
                                                else
                                                    Person[0].Time = 0;

                                                SWAT_Common_Shoot();

                                                B_Pressed = true;
                                            }
                                        }
                                        else
                                            if (Control.Buttons.X == ButtonState.Pressed)
                                            {
                                                if (!X_Pressed)
                                                {
                                                    // Same rule as A, matching Button.Button 2.
                                                    if (Button.Button == 2)
                                                    {
                                                        if (Person[Button.Person].Type == person_type.Hostile)
                                                            Shoot_Hostile();
                                                        else
                                                            Shoot_Bystander();
                                                    }
                                                    else
                                                        Person[0].Time = 0;

                                                    SWAT_Common_Shoot();

                                                    X_Pressed = true;
                                                }
                                            }
                                            else
                                                if (Control.Buttons.Y == ButtonState.Pressed)
                                                {
                                                    if (!Y_Pressed)
                                                    {
                                                        // Same rule as A, matching Button.Button 3.
                                                        if (Button.Button == 3)
                                                        {
                                                            if (Person[Button.Person].Type == person_type.Hostile)
                                                                Shoot_Hostile();
                                                            else
                                                                Shoot_Bystander();
                                                        }
                                                        else
                                                            Person[0].Time = 0;
                                                        
                                                        SWAT_Common_Shoot();

                                                        Y_Pressed = true;
                                                    }
                                                }
                                }   // Person[0].Time == Person[0].Time_Max
                    }   // Sniper_Targets.Count == 0
                }   // !Breached
            }

            // During stages 2 to 4 the lead officer's frame rises every 3 calls up to 5; at other
            // times it falls every 5 calls back to 0 while doors remain.
            if (Breached && Breach_Stage > 1 && Breach_Stage < 5)
            {
                Person[0].Counter++;
                if (Person[0].Counter >= 3)
                {
                    Person[0].Counter = 0;
                    if (Person[0].Frame < 5)
                        Person[0].Frame++;
                }
            }
            else
                if (Door.Count > 0)
                {
                    Person[0].Counter++;
                    if (Person[0].Counter >= 5)
                    {
                        Person[0].Counter = 0;
                        if (Person[0].Frame > 0)
                            Person[0].Frame--;
                    }
                }

            // Once buttons are active and stage 3 is reached, the officer aims at Person[Target].
            if (Button.Active)
                if (Breach_Stage > 2)
                    Person[0].Target_Rotation = MyMath.GetAngle(MyMath.PointTo(Person[0].Position, Person[Target].Position));

            // Both officers turn toward Target_Rotation, with 15 degrees passed to MyMath.Turn as
            // the step.
            Person[0].Rotation = MyMath.Turn(Person[0].Rotation, Person[0].Target_Rotation, MathHelper.ToRadians(15));
            Person[1].Rotation = MyMath.Turn(Person[1].Rotation, Person[1].Target_Rotation, MathHelper.ToRadians(15));

            for (int i = 0; i < Person.Count; i++)
                if (Person[i].Active)
                {
                    // Dead persons drift with Direction, which keeps 95 percent of its value each
                    // call, and they step toward frame 2 every Anim_Speed calls.
                    if (Person[i].Dead)
                    {
                        Person[i].Counter++;

                        Person[i].Position += Person[i].Direction;
                        Person[i].Direction *= 0.95f;

                        if (Person[i].Counter >= Person[i].Anim_Speed)
                        {
                            Person[i].Counter = 0;

                            if (Person[i].Frame < 2)
                                Person[i].Frame++;
                        }

                        // At frame 2 the pool grows by one per call until it reaches Pool_Max.
                        if (Person[i].Frame == 2)
                            if (Person[i].Pool < Person[i].Pool_Max)
                                Person[i].Pool++;
                    }
                }

            // Expired flashes are removed during the scan, and i is stepped back so the item that
            // shifts into slot i is not skipped.
            for (int i = 0; i < Flash.Count; i++)
            {
                Flash[i].Counter--;

                if (Flash[i].Counter <= 0)
                {
                    Flash.RemoveAt(i);
                    i--;
                }
            }

            // The broken door spins by 2 per call and moves by Direction, which keeps 90 percent
            // each call. It is replaced by an inactive door_broke once Time runs out.
            if (Door_Broke.Active)
            {
                Door_Broke.Rotation += 2;

                Door_Broke.Position += Door_Broke.Direction;
                Door_Broke.Direction *= 0.9f;

                Door_Broke.Time--;

                if (Door_Broke.Time <= 0)
                    Door_Broke = new door_broke(false);
            }

            // The drug, shrapnel and spray lists advance through their own update methods.
            Drug_Move();

            Shrap_Move();

            Spray_Move();

            // The officer's Time refills by one per call up to Time_Max; this is the recovery that
            // gates button input above.
            if (Person[0].Time < Person[0].Time_Max)
                Person[0].Time++;

            if (Button.Active)
                if (Button.Flash > 0)
                    Button.Flash--;

            // Each person's flash and recoil count down to 0.
            for (int i = 0; i < Person.Count; i++)
            {
                if (Person[i].Flash > 0)
                    Person[i].Flash--;

                if (Person[i].Recoil > 0)
                    Person[i].Recoil--;
            }

            // Timer counts only after the first breach has started it.
            if (Start_Timer)
                Timer++;

            // ROT wraps to stay within 0 to 359, and Flashing cycles from 0 to Flashing_Max - 1.
            ROT++;
            if (ROT >= 360)
                ROT -= 360;

            Flashing++;
            if (Flashing >= Flashing_Max)
                Flashing = 0;

            // Screen_Flash and Bullet_Counter count down to 0, and Bullet_Counter reaching 0 lets
            // the sniper fire again.
            if (Screen_Flash > 0)
                Screen_Flash--;

            if (Bullet_Counter > 0)
                Bullet_Counter--;

            // While Shake_Counter runs, Shake gets a new offset from GetRandomInteger(-1, 1) on
            // each axis every call, and it snaps back to zero when the counter ends.
            if (Shake_Counter > 0)
            {
                Shake_Counter--;

                Shake = new Vector2(MyMath.GetRandomInteger(-1, 1), MyMath.GetRandomInteger(-1, 1));
            }
            else
                Shake = Vector2.Zero;

            // Once the breach has begun, Play_Music runs on every unpaused call.
            if (Music_Start)
                Play_Music();

            if (!Pause)
            {
                // Chatter is paused while Radio plays and resumed once Radio stops.
                if (Radio.IsPlaying && Chatter.IsPlaying)
                    Chatter.Pause();

                if (!Radio.IsPlaying && Chatter.IsPaused)
                    Chatter.Resume();
            }

            // Button closes half the gap to Target_Position each call; from 40 away it goes 20,
            // 10, 5.
            Button.Position += (Button.Target_Position - Button.Position) / 2;
        }

        // Back is checked outside the pause logic, so the quit prompt can open whether or not the
        // game is paused.
        if (Control.Buttons.Back == ButtonState.Released)
            Back_Pressed = false;

        // Back opens the quit prompt once per press.
        if (Control.Buttons.Back == ButtonState.Pressed && !Back_Pressed)
        {
            Error_Call((PlayerIndex)Primary_Pad, "WARNING", "QUIT GAME?", ["Keep Playing", "Return To Title Screen"], MessageBoxIcon.Warning);

            MySoundBank.PlayCue("click");

            Back_Pressed = true;
        }
    }
}
