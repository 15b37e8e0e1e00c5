/*
 * Runs a 1280x720 game as a state machine driven by XNA's Update and Draw. Update handles a
 * frame-counted save first, then, when no fade is running and no error or Guide is showing, checks
 * the profile and trial mode and sends control to the handler for the current state. Draw picks
 * the matching screen for that state, lays saving and loading bars over it, and finishes with a
 * black fade box. Load delays for a few frames, loads all remaining content, calls Init_Game and
 * fades to Splash. Init_Title resets a session, and Init_Level either moves to the next level or
 * retries the current one after a loss.
 */
using System;
using System.Collections.Generic;
using Microsoft.Xna.Framework;
using Microsoft.Xna.Framework.Audio;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.GamerServices;
using Microsoft.Xna.Framework.Graphics;
using Microsoft.Xna.Framework.Input;
using Microsoft.Xna.Framework.Media;
using Microsoft.Xna.Framework.Storage;
using System.Xml.Serialization;
using System.IO;

namespace RAID {
    public partial class Game1 : Microsoft.Xna.Framework.Game {

        GraphicsDeviceManager graphics;
        SpriteBatch spriteBatch;
        GamePadState Control;

        /// <summary>
        /// Starts in Load, so the first Update calls Load() and the first Draw shows the upsell
        /// image with LOADING. Only Font and image_upsell exist at that point.
        /// </summary>
        state State = state.Load;
        state TargetState;

        error Error = new error();
        mirovia MIROVIA = new mirovia();

        SpriteFont Font;

        /// <summary>
        /// When Signed_In is true and DataLoaded is false, Draw shows a LOADING bar, as long as
        /// Press_Start and Error.No_Load are both false.
        /// </summary>
        bool DataLoaded, Signed_In;
        /// <summary>
        /// Gates the SAVING and LOADING overlays in Draw. When it is false, neither bar is drawn.
        /// </summary>
        bool Uses_Data = true;

        StorageDevice storagedevice;
        IAsyncResult iasyncresult;
        FileStream filestream;
        StorageContainer container;

        SaveGameData savegamedata = new SaveGameData();

        bool StorageDeviceSelected;

        /// <summary>
        /// Frame countdown for saving. While it is positive, Update skips all state logic,
        /// decrements it once per frame, and calls SaveData only on the frame where it equals 1.
        /// With a value of 3, SaveData runs on the third Update and state logic resumes on the
        /// fourth.
        /// </summary>
        int SaveGameRequested = 0;

        string File_Name = "RAID_Save";

        string Primary_Player_Name;

        AudioCategory Volume;

        AudioEngine MyAudioEngine;
        WaveBank MyWaveBank;
        SoundBank MySoundBank;

        /// <summary>
        /// All four cues are fetched once in Initialize. Music_Title is fetched again in Init_Title
        /// before it replays, because an XACT Cue instance is played only once.
        /// </summary>
        Cue Music, Music_Title, Chatter, Radio;

        /// <summary>
        /// Each entry is a cue name in the sound bank. Music is first created from "track0".
        /// </summary>
        string[] Tracks = { "track0", "track1", "track2", "track3" };
        int Track;

        List<string> Playlist;


        Texture2D image_title, image_box, image_control_lb, image_mirovia_bar, image_mirovia_back, image_mirovia_arrow, image_mirovia_controls, image_mirovia_logo, image_mirovia_coin;
        Texture2D image_control_a, image_control_b, image_control_x, image_control_y, image_control_back;
        Texture2D image_menu_pointer;


        bool Back_Pressed = false, Start_Pressed = false, LB_Pressed = false;
        bool A_Pressed = false, B_Pressed = false, X_Pressed = false, Y_Pressed = false;
        bool Move_Pressed = false;
        /// <summary>
        /// Init_Game sets I_Bought_The_Game to false when Guide.IsTrialMode is true. Otherwise the
        /// field keeps its current value.
        /// </summary>
        bool I_Bought_The_Game = false, Press_Start = true;
        bool Music_Is_On = true, Pause = false, Guide_Paused = false;
        bool Menu_Short = true;

        bool Is_Guest = false;

        int Primary_Pad = 1;
        int Fade, FadeTarget;
        int Splash_Counter = 0;
        int Menu_Selection = 0, Pause_Counter = 0;
        /// <summary>
        /// Load decrements this once per call and loads content only when it reaches 0. With 3, the
        /// loading screen is drawn for three frames and the blocking load runs on the fourth
        /// Update.
        /// </summary>
        int Load_Wait = 3;

        /// <summary>
        /// Update adds 1 to Coin each frame in Splash and MIROVIA and resets it to 0 when it hits
        /// 360, so it cycles through 0 to 359.
        /// </summary>
        float Pulse = 0, Coin = 0;

        string[] Menu_Items = {"Play", "How To Play", "Music", "AldaTia", "Unlock Full Game"};
        Color Text_Color = Color.White;

        #region RAID Game
        /// <summary>
        /// Load fills this from "MIROVIA/cover (0)" through "MIROVIA/cover (32)". Titles below has
        /// the same 33 entries.
        /// </summary>
        Texture2D[] image_covers = new Texture2D[33];
        string[] Titles = { "A Killer's Dream", "Crisis Nuclear Holocaust", "Mirror", "Advanced Rock Paper Scissors", "Arrow Run", "Bed Time Nursery Rhymes", "Blow", "Cassie's Corner", "Drop Zone", "Head Shot", "Head Shot 2", "Johnny's Minefield", "Johnny's Skydiving Lessons", "Reef Rave", "The Drinking Game", "The Headsman", "Wacky Water Fun", "War: The Card Game Advanced", "Who Did I Date Last Night?", "Don't Be Nervous Talking To Girls", "Hotel Danger", "Boom Chick Chick", "Mind Warp", "Murder On Snake Road", "Asylum", "Hockey Fights", "Toad Man's Bizarre Quest", "Catch Me If You Can", "The Secret To The Perfect Pickup Line", "Ranger", "Try Not To Fart", "So Many Girls So Little Time", "RAID" };

        bool Place_Sniper = false, Sniper_Active = false, Breached = false, First_Door = false, No_Targets = false, Lose = false, Start_Timer = false;
        bool Show_Rules = false, End_Level_Wait = false, First_Breach = false, Music_Start;
        bool Hardcore = false, Hardcore_Unlocked = false;

        int Level, Selected_Door, Breach_Stage = 0, Breach_Counter, Target;
        int Shake_Counter, Music_Countdown;
        /// <summary>
        /// Matches the first dimension of image_levels. Init_Level wraps Level from 49 back to 0
        /// when it reaches this value.
        /// </summary>
        int Max_Levels = 50;
        int Flashing = 0, Flashing_Max = 10, Speed = 0, Stage = 0, Continues, Hostile_Shot = 0, Screen_Flash = 0;
        int SWAT_Wait = 0, SWAT_Wait_Max = 30;
        int Score, Score_Target, Score_Inc, Score_Counter;
        int Life, Life_Max = 3;
        int Ground = 0, Wall = 0;
        int Trial_Level = 16;

        float Timer;
        float ROT;
        float Lose_Counter, Lose_Counter_Max = 240f, Bullet_Counter, Bullet_Counter_Max = 30f, Bullet_Rotation;
        float Win_Counter, Win_Counter_Max = 30f;
        float Speed_Float = 0;

        Texture2D[] image_drug = new Texture2D[4];
        Texture2D[] image_floor = new Texture2D[40], image_wall = new Texture2D[20];
        Texture2D[] image_breach = new Texture2D[6], image_clear = new Texture2D[6];
        /// <summary>
        /// Index [i, 0] holds "levels/level" + i and [i, 1] holds "levels/roof" + i, one pair for
        /// each of the 50 levels.
        /// </summary>
        Texture2D[,] image_levels = new Texture2D[50,2];
        Texture2D[] image_buttons = new Texture2D[4];
        Texture2D image_tile, image_tick, image_door, image_flash, image_button_flash, image_window, image_sniper, image_glass, image_blood, image_pool;
        Texture2D image_rules1, image_rules5, image_rules7, image_rules8, image_rules23;
        Texture2D image_help_sniper, image_life_big, image_ranger_title, image_volume0, image_volume1;
        Texture2D image_miss, image_miss2, image_getready, image_a, image_b, image_x, image_y;
        Texture2D image_bullet, image_target, image_shingle, image_shell, image_spray, image_info_bar, image_upsell;

        /// <summary>
        /// For each hostile a, index [a, 0] is the base texture and [a, 1] and [a, 2] are its
        /// "_death0" and "_death1" textures.
        /// </summary>
        Texture2D[,] image_hostile = new Texture2D[10,3];
        Texture2D[] image_innocent = new Texture2D[10];
        Texture2D[] image_dead = new Texture2D[10];
        /// <summary>
        /// Init_Level cycles Ground through these 18 textures, independently of the 50 levels.
        /// </summary>
        Texture2D[] image_ground = new Texture2D[18];       

        /// <summary>
        /// Init_Game derives Center from this value as (16, 16), half a cell on each axis.
        /// </summary>
        int Grid_Size = 32;

        Vector2 Building_Position, Center, Front_Door, Sniper_Position;

        Vector2 Shake;

        Color[,] Grid;

        Color[,] Roof;

        Vector2 Bullet_Position;

        List<person> Person;
        List<door> Door, Windows;
        List<int> Sniper_Targets;
        List<flash> Flash;
        List<shrap> Shrap;
        List<spray> Spray;
        List<drug> Drug;

        door_broke Door_Broke;

        highscore Highscore = new highscore(false);

        button Button = new button();

        type_of_gameover Type_Of_GameOver;

        Video Ranger;
        VideoPlayer player = new VideoPlayer();
        Texture2D videoTexture;
        #endregion
        
        /// <summary>
        /// The GamerServicesComponent is added here because Update and Init_Game use Guide.
        /// </summary>
        public Game1() {
            graphics = new GraphicsDeviceManager( this );
            graphics.PreferredBackBufferWidth = 1280;
            graphics.PreferredBackBufferHeight = 720;
            Content.RootDirectory = "Content";
            Components.Add( new GamerServicesComponent( this ) );
        }

        protected override void Initialize() {

            // The XACT engine, wave bank and sound bank load from fixed paths under Content. The
            // banks depend on the engine, so the engine is created first.
            MyAudioEngine = new AudioEngine("Content\\audio.xgs");
            MyWaveBank = new WaveBank(MyAudioEngine, "Content\\Wave Bank.xwb");
            MySoundBank = new SoundBank(MyAudioEngine, "Content\\Sound Bank.xsb");

            Volume = MyAudioEngine.GetCategory("Music");

            Music = MySoundBank.GetCue("track0");
            Music_Title = MySoundBank.GetCue("title");
            Chatter = MySoundBank.GetCue("chatter");
            Radio = MySoundBank.GetCue("officer_down");

            // base.Initialize triggers LoadContent, so the audio is ready before any content
            // loads.
            base.Initialize();
        }

        /// <summary>
        /// Loads only what the Load screen draws: the font and the upsell image. Everything else
        /// waits until Load() runs from Update.
        /// </summary>
        protected override void LoadContent() {

            spriteBatch = new SpriteBatch( GraphicsDevice );

            Font = Content.Load<SpriteFont>("Font");

            image_upsell = Content.Load<Texture2D>("upsell");

        }

        protected override void UnloadContent() {

        }

        protected override void Update(GameTime gameTime) {
            
            // While an error is showing, only Error_Show runs. The condition below then skips
            // saving and state logic.
            if( Error.Show ) Error_Show();

            if( !Error.Show && !Guide.IsVisible ) {
                
                #region Saving

                if( SaveGameRequested > 0 ) {
                    
                    if( SaveGameRequested == 1 ) SaveData();

                    SaveGameRequested--;
                }

                #endregion

                else {
                    // State logic runs only when no fade is in progress, so input cannot change
                    // state halfway through a transition. FadeTo sets FadeTarget, and FadeScreen
                    // in Draw moves Fade towards it.
                    if( Fade == 0 && FadeTarget == 0 ) {

                        // These run every frame before the state handler, but only when no fade is
                        // in progress.
                        Check_Profile();
                        Check_Trial_Mode();

                        // Any state that is not Load, Splash, Title or MIROVIA falls through to
                        // Play_Nav, so a new state value needs its own branch here.
                        if( State == state.Load ) Load();
                        else if( State == state.Splash ) Splash_Nav();
                        else if( State == state.Title ) Title_Nav();
                        else if( State == state.MIROVIA ) MIROVIA_Nav();
                        else Play_Nav();

                    }
                }
            }

            if( State == state.Splash || State == state.MIROVIA ) {
                Coin += 1;
                if( Coin == 360 ) Coin = 0;
            }

            #region Game Guide Pause and Unpause Checker

            // Guide_Paused records that the Guide caused the pause. Only that pause is lifted when
            // the Guide closes; a pause the player started stays on because Guide_Paused is false.
            if( Guide.IsVisible && State == state.Play && !Pause ) {
                Guide_Paused = true;
                Pause_Game();
            }

            if( !Guide.IsVisible && State == state.Play && Pause && Guide_Paused ) UnPause_Game();

            #endregion
            
            // The XACT engine must be updated every frame so cues keep playing.
            MyAudioEngine.Update();

            base.Update( gameTime );
        }

        /// <summary>
        /// Everything is drawn inside one SpriteBatch Begin/End. The fade box is drawn last so it
        /// darkens the state screen and the overlays together.
        /// </summary>
        protected override void Draw(GameTime gameTime) {
            GraphicsDevice.Clear( Color.Black );

            spriteBatch.Begin();

            if (State == state.Load) {
                #region Load

                spriteBatch.Draw(image_upsell, Vector2.Zero, Color.White);

                // The origin is half the width of "LOADING" and half the height of "0", which
                // centres the scaled text on the point (640, 485).
                spriteBatch.DrawString(Font, "LOADING", new Vector2(640, 485), Color.White, 0, new Vector2(Font.MeasureString("LOADING").X / 2, Font.MeasureString("0").Y / 2), .75f, SpriteEffects.None, 0);


                #endregion
            }
            else if (State == state.Title) Title_Draw();
            else if (State == state.Splash) Splash_Draw();
            else if (State == state.MIROVIA) MIROVIA_Draw();
            else Play_Draw();

            if (Uses_Data) {

                #region Saving

                if (SaveGameRequested > 0) {
                    // Using an origin of half the bar's size centres it on (640, 360), the middle
                    // of the 1280x720 back buffer.
                    spriteBatch.Draw(image_mirovia_bar, new Vector2(640, 360), null, Color.White, 0, new Vector2(image_mirovia_bar.Width / 2, image_mirovia_bar.Height / 2), 1, SpriteEffects.None, 0);
                    spriteBatch.DrawString(Font, "SAVING", new Vector2(640, 360), Color.White, 0, new Vector2(Font.MeasureString("SAVING").X / 2, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0);
                }

                #endregion

                // The LOADING bar appears only after the player has passed the press-start screen
                // while signed in, and only until data finishes loading or a load error is
                // flagged.
                if (Signed_In && !Press_Start && !DataLoaded && !Error.No_Load) {
                    spriteBatch.Draw(image_mirovia_bar, new Vector2(640, 360), null, Color.White, 0, new Vector2(image_mirovia_bar.Width / 2, image_mirovia_bar.Height / 2), 1, SpriteEffects.None, 0);
                    spriteBatch.DrawString(Font, "LOADING", new Vector2(640, 360), Color.White, 0, new Vector2(Font.MeasureString("LOADING").X / 2, Font.MeasureString("0").Y / 2), 1f, SpriteEffects.None, 0);
                }
            }

            // FadeScreen runs before the box is drawn, so the box reflects this frame's Fade
            // value.
            FadeScreen();

            // Fade is used as the alpha of a full-screen black box. A value of 0 draws nothing,
            // and the byte cast means values are read as 0 to 255.
            if (Fade > 0) spriteBatch.Draw(image_box, new Rectangle(0, 0, 1280, 720), new Color((byte)0, (byte)0, (byte)0, (byte)Fade));

            spriteBatch.End();

            base.Draw( gameTime );
        }

        /// <summary>
        /// Blocks one Update to load all textures and the video. It runs only when Fade and
        /// FadeTarget are 0, because Update dispatches state handlers only then.
        /// </summary>
        void Load() {
            if (Load_Wait > 0) Load_Wait--;
            else {
                Ranger = Content.Load<Video>("Ranger");

                image_volume0 = Content.Load<Texture2D>("volume0");
                image_volume1 = Content.Load<Texture2D>("volume1");
                image_ranger_title = Content.Load<Texture2D>("ranger_title");

                #region Title and Generic Images
                image_title = Content.Load<Texture2D>("title");
                image_box = Content.Load<Texture2D>("box");

                image_control_a = Content.Load<Texture2D>("control_a");
                image_control_b = Content.Load<Texture2D>("control_b");
                image_control_x = Content.Load<Texture2D>("control_x");
                image_control_y = Content.Load<Texture2D>("control_y");
                image_control_lb = Content.Load<Texture2D>("control_lb");
                image_control_back = Content.Load<Texture2D>("back");
                image_menu_pointer = Content.Load<Texture2D>("menu_pointer");
                #endregion

                #region MIROVIA

                image_mirovia_bar = Content.Load<Texture2D>("MIROVIA/mirovia_bar");
                image_mirovia_back = Content.Load<Texture2D>("MIROVIA/mirovia_back");
                image_mirovia_arrow = Content.Load<Texture2D>("MIROVIA/mirovia_arrow");
                image_mirovia_controls = Content.Load<Texture2D>("MIROVIA/mirovia_controls");
                image_mirovia_coin = Content.Load<Texture2D>("MIROVIA/mirovia_coin");

                image_mirovia_logo = Content.Load<Texture2D>("MIROVIA/mirovia_logo");

                for (int i = 0; i < image_covers.Length; i++) image_covers[i] = Content.Load<Texture2D>("MIROVIA/cover (" + i.ToString() + ")");

                #endregion

                #region Rules
                image_info_bar = Content.Load<Texture2D>("info_bar");
                image_spray = Content.Load<Texture2D>("spray");
                image_shell = Content.Load<Texture2D>("shell");
                image_shingle = Content.Load<Texture2D>("shingle");
                image_target = Content.Load<Texture2D>("target");
                image_bullet = Content.Load<Texture2D>("bullet");
                image_rules1 = Content.Load<Texture2D>("rules1");
                image_rules5 = Content.Load<Texture2D>("rules5");
                image_rules7 = Content.Load<Texture2D>("rules7");
                image_rules8 = Content.Load<Texture2D>("rules8");
                image_rules23 = Content.Load<Texture2D>("rules23");

                image_a = Content.Load<Texture2D>("a");
                image_b = Content.Load<Texture2D>("b");
                image_x = Content.Load<Texture2D>("x");
                image_y = Content.Load<Texture2D>("y");

                image_help_sniper = Content.Load<Texture2D>("help_sniper");
                image_life_big = Content.Load<Texture2D>("life_big");

                image_getready = Content.Load<Texture2D>("getready");
                image_miss2 = Content.Load<Texture2D>("miss2");
                image_miss = Content.Load<Texture2D>("miss");
                image_pool = Content.Load<Texture2D>("pool");
                image_glass = Content.Load<Texture2D>("glass");
                image_blood = Content.Load<Texture2D>("blood");
                #endregion

                #region Main Game
                image_sniper = Content.Load<Texture2D>("sniper");

                image_button_flash = Content.Load<Texture2D>("button_flash");
                image_window = Content.Load<Texture2D>("window");
                image_flash = Content.Load<Texture2D>("flash");
                image_door = Content.Load<Texture2D>("door");
                image_tick = Content.Load<Texture2D>("tick");
                image_tile = Content.Load<Texture2D>("tile");


                for (int i = 0; i < image_levels.GetLength(0); i++) {
                    image_levels[i, 0] = Content.Load<Texture2D>("levels/level" + i.ToString());
                    image_levels[i, 1] = Content.Load<Texture2D>("levels/roof" + i.ToString());
                }

                for (int i = 0; i < image_ground.Length; i++) image_ground[i] = Content.Load<Texture2D>("ground/ground" + i.ToString());

                for (int i = 0; i < image_breach.Length; i++) image_breach[i] = Content.Load<Texture2D>("breach" + i.ToString());
                for (int i = 0; i < image_clear.Length; i++) image_clear[i] = Content.Load<Texture2D>("clear" + i.ToString());

                // Floor and wall asset names are 1-based: index 0 loads "floor (1)" and index 39
                // loads "floor (40)".
                for (int i = 0; i < image_floor.Length; i++) image_floor[i] = Content.Load<Texture2D>("floor/floor (" + (i + 1).ToString() + ")");
                for (int i = 0; i < image_wall.Length; i++) image_wall[i] = Content.Load<Texture2D>("wall/wall (" + (i + 1).ToString() + ")");

                // image_dead shares this loop and image_innocent's length, so innocent i and its
                // "_dead" texture always share index i.
                for (int i = 0; i < image_innocent.Length; i++) {
                    image_innocent[i] = Content.Load<Texture2D>("innocent" + i.ToString());
                    image_dead[i] = Content.Load<Texture2D>("innocent" + i.ToString() + "_dead");
                }

                for (int i = 0; i < image_drug.Length; i++)
                    image_drug[i] = Content.Load<Texture2D>("drug" + i.ToString());

                for (int a = 0; a < image_hostile.GetLength(0); a++) {
                    for (int b = 0; b < image_hostile.GetLength(1); b++) {
                        // Column 0 gets the base texture. Columns b of 1 or more get "_death" + (b
                        // - 1).
                        if (b == 0) image_hostile[a, b] = Content.Load<Texture2D>("hostile" + a.ToString());
                        else image_hostile[a, b] = Content.Load<Texture2D>("hostile" + a.ToString() + "_death" + (b - 1).ToString());
                    }
                }
                #endregion

                // Init_Game must come after the loads above, because it copies the control
                // textures into image_buttons.
                Init_Game();

                FadeTo(state.Splash);
            }
        }

        /// <summary>
        /// One-time setup after content loads: resets the high-score slots, maps button textures
        /// and places Guide notifications.
        /// </summary>
        void Init_Game() {
            
            if (Guide.IsTrialMode) I_Bought_The_Game = false;

            // The loop length comes from Highscore.Score but also indexes savegamedata.Scores, so
            // Scores must be at least as long.
            for (int i = 0; i < Highscore.Score.Length; i++) {
                Highscore.Score[i] = new score();
                savegamedata.Scores[i] = new score();
            }

            #region Main Game
            // Index 0 to 3 maps to A, B, X and Y, in that order.
            image_buttons[0] = image_control_a;
            image_buttons[1] = image_control_b;
            image_buttons[2] = image_control_x;
            image_buttons[3] = image_control_y;

            Center = new Vector2(Grid_Size / 2, Grid_Size / 2);
            #endregion

            Guide.NotificationPosition = Microsoft.Xna.Framework.GamerServices.NotificationPosition.BottomCenter;
        }

        void Init_Title() {

            // Level, Stage and Ground start at -1 so the first Init_Level increments each of them
            // to 0.
            Level = -1;
            Stage = -1;
            Ground = -1;

            Continues = 5;
            Life = Life_Max;

            Menu_Selection = 0;

            Score = 0;
            Score_Target = 0;

            Music_Countdown = 120;

            // The title cue is replaced and started only if it is not already playing, so
            // returning to the title does not restart music that is still running.
            if (!Music_Title.IsPlaying) {
                Music_Title = MySoundBank.GetCue("title");
                Music_Title.Play();
            }

            Highscore.Init = false;
            Lose = false;

            Create_Playlist();

            Music_Start = false;

            // Switches state directly, with no fade.
            State = state.Title;
        }

        /// <summary>
        /// Prepares one round. If Lose is false it advances to the next level; if Lose is true it
        /// spends a continue and rebuilds the same level. After that it resets all per-round flags,
        /// lists and counters.
        /// </summary>
        void Init_Level() {

            if( !Lose ) {
                Ground++;
                // Ground wraps from 17 to 0 on its own 18-step cycle, so it drifts against Level.
                if( Ground == image_ground.Length ) Ground = 0;

                Level++;
                // On the 51st level, Level goes from 49 to 50 and is reset to 0, and Ground is
                // forced to 0 so the cycle restarts in step.
                if( Level == Max_Levels ) {
                    Level = 0;
                    Ground = 0;
                }

                Stage++;


                // Speed_Float drops by 0.5 per level while positive, and Speed is its truncated
                // integer. For example, 2.0 becomes 1.5 and Speed is 1; the next level gives 1.0
                // and Speed 1; then 0.5 gives Speed 0.
                if( Speed_Float > 0 ) Speed_Float -= 0.5f;

                Speed = (int)Speed_Float;

                Life = Life_Max;

            } else {
                // A retry keeps Level, Stage, Ground and Speed unchanged. It only spends a
                // continue and refills Life.
                Continues--;
                Life = Life_Max;

            }

            Breach_Stage = 0;

            Breached = false;
            First_Door = true;

            // Outside Hardcore the sniper first appears on Stage 4, after Stages 0 to 3. In
            // Hardcore it is active from Stage 0.
            if( Stage > 3 || Hardcore ) {
                Sniper_Active = true;
                Place_Sniper = true;

            } else {
                Sniper_Active = false;
                Place_Sniper = false;
            }
            

            Start_Timer = false;

            Pause = false;
            Guide_Paused = false;

            // Cleared only after the branch above has read Lose to choose between advancing and
            // retrying.
            Lose = false;

            End_Level_Wait = true;
            First_Breach = true;

            Button.Active = false;

            Hostile_Shot = 0;

            // Rules screens appear on Stages 0, 4, 6, 7 and 22, and never in Hardcore. Stage 4 is
            // also the first stage with the sniper outside Hardcore.
            if( ( Stage == 0 || Stage == 4 || Stage == 6 || Stage == 7 || Stage == 22 ) && !Hardcore ) Show_Rules = true;
            else Show_Rules = false;

            // The list is rebuilt each round with the two SWAT entries added before Level_Build
            // runs, so they come first in the list.
            Person = new List<person>();

            Person.Add( new person( person_type.SWAT_Clear, 0 ) );
            Person.Add( new person( person_type.SWAT_Breach, 0 ) );

            Level_Build();

            // Effect lists are recreated for each round, so nothing from the previous level
            // carries over.
            Flash = new List<flash>();
            Shrap = new List<shrap>();
            Spray = new List<spray>();
            Drug = new List<drug>();

            Sniper_Targets = new List<int>();

            Door_Broke = new door_broke( false );

            // The sniper starts at (640, 360), the centre of the 1280x720 back buffer.
            Sniper_Position = new Vector2( 640, 360 );

            Screen_Flash = 0;

            Bullet_Counter = 0;

            Shake_Counter = 0;

            Timer = 0;
            // Win_Counter starts full and counts down once the round has ended.
            Win_Counter = Win_Counter_Max;
            
        }
    }
}
