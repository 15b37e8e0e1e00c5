/*
 * Runs one Game1 per test on a single background thread, which keeps the window and GL context on
 * one thread across every test. Each piece of work that touches the game is queued on Work and
 * waited for by On, which rethrows any failure on the test thread. Keys reach the game through the
 * static Test_Keys field of the GamePad type in the game's assembly; Frames sets the field before
 * running frames and clears it afterwards. Get, Set and Call reach Game1's private members by
 * name, and ToTitle, ToMenu and ToPlay chain Until calls to walk a new game forward.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Threading;
using Microsoft.Xna.Framework.Input;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace RAID.Tests
{
    /// <summary>
    /// A real Game1, as Program.Main makes it, run frame by frame on one thread (the one that owns
    /// its window and GL context), with the pad stand-in's keys held by the test. Saves go to a
    /// fresh folder unless one is given.
    /// </summary>
    sealed class Play : IDisposable
    {
        /// <summary>
        /// There is one consumer, so queued actions run in order, one at a time.
        /// </summary>
        static readonly BlockingCollection<Action> Work = new BlockingCollection<Action>();
        /// <summary>
        /// Test_Keys is static, so every SetValue on it passes null as the target.
        /// </summary>
        static readonly FieldInfo Pad = typeof(Game1).Assembly.GetType("Microsoft.Xna.Framework.Input.GamePad").GetField("Test_Keys");
        const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;

        static Play()
        {
            // A background thread does not keep the test process alive, and this one thread serves
            // every Play for the whole run.
            new Thread(() => { foreach (Action a in Work.GetConsumingEnumerable()) a(); }) { IsBackground = true }.Start();
        }

        public static void On(Action action)
        {
            Exception error = null;
            using (ManualResetEventSlim done = new ManualResetEventSlim())
            {
                // done.Set runs after the catch, so Wait returns even when the action throws.
                Work.Add(() => { try { action(); } catch (Exception e) { error = e; } done.Set(); });
                done.Wait();
            }
            if (error != null)
                ExceptionDispatchInfo.Capture(error is TargetInvocationException ? error.InnerException : error).Throw();
        }

        public readonly string Saves;
        public Game1 Game;

        public Play(string saves = null)
        {
            Saves = saves ?? Directory.CreateTempSubdirectory().FullName;
            // Saves are written under this variable, giving the path that Save builds below.
            Environment.SetEnvironmentVariable("XDG_DATA_HOME", Saves);
            Pad.SetValue(null, null);
            On(() =>
            {
                Game = new Game1();
                Game.IsFixedTimeStep = false;
                Game.InactiveSleepTime = TimeSpan.Zero;
            });
        }

        public string Save => Path.Combine(Saves, "RAID_Save", "RAID_Save.sav");

        /// <summary>
        /// Unlike Call, Get and Set run on the test thread; On has already returned, so no frame is
        /// running while they read or write.
        /// </summary>
        public T Get<T>(string name) => (T)typeof(Game1).GetField(name, Any).GetValue(Game);

        public void Set(string name, object value) => typeof(Game1).GetField(name, Any).SetValue(Game, value);

        public object Call(string name, params object[] args)
        {
            object result = null;
            On(() => result = typeof(Game1).GetMethod(name, Any).Invoke(Game, args));
            return result;
        }

        public state State => Get<state>("State");

        public error Error => Get<error>("Error");

        /// <summary>
        /// Runs n frames with the keys held down.
        /// </summary>
        public void Frames(int n, params Keys[] keys)
        {
            Pad.SetValue(null, new KeyboardState(keys));
            On(() => { for (int i = 0; i < n; i++) Game.RunOneFrame(); });
            // The keys are cleared after the frames, so nothing stays held into the next call.
            Pad.SetValue(null, new KeyboardState());
        }

        /// <summary>
        /// Presses a key for one frame and releases it for the next.
        /// </summary>
        public void Tap(Keys key)
        {
            Frames(1, key);
            Frames(1);
        }

        public void Until(Func<bool> done, int max = 1200, params Keys[] keys)
        {
            // The condition is checked before each frame; with the default max of 1200, the 1201st
            // check throws with the current state in its message.
            for (int i = 0; !done(); i++)
            {
                if (i == max) throw new TimeoutException("the game did not get there: " + State);
                Frames(1, keys);
            }
        }

        /// <summary>
        /// No fade is running or pending and no save has been requested.
        /// </summary>
        public bool Settled => Get<int>("Fade") == 0 && Get<int>("FadeTarget") == 0 && Get<int>("SaveGameRequested") == 0;

        public void ToTitle() => Until(() => State == state.Title && Settled);

        public void ToMenu()
        {
            ToTitle();
            Tap(Keys.Enter);
            Until(() => Get<bool>("DataLoaded") && Settled);
            // One more frame runs after the data loads and the fade settles.
            Frames(1);
        }

        public void ToPlay()
        {
            ToMenu();
            Tap(Keys.A);
            Until(() => State == state.Play && Settled);
        }

        public void Dispose()
        {
            Pad.SetValue(null, null);
            On(() => Game.Dispose());
        }
    }
}
