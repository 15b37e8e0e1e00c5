// Stand-in for the Xbox 360 controller, a device these machines lack: pad one is the keyboard
// (A, B, X, Y; Enter is Start, Escape is Back, Q is the left shoulder; the arrow keys are both the
// D-pad and the left stick), and the other pads are not connected.
namespace Microsoft.Xna.Framework.Input
{
    public static class GamePad
    {
        /// <summary>
        /// Keys that a test holds down in place of the keyboard's.
        /// </summary>
        public static KeyboardState? Test_Keys;

        public static GamePadState GetState(PlayerIndex playerIndex)
        {
            if (playerIndex != PlayerIndex.One)
                return GamePadState.Default;

            KeyboardState keys = Test_Keys ?? Keyboard.GetState();
            Buttons buttons = 0;
            if (keys.IsKeyDown(Keys.A)) buttons |= Buttons.A;
            if (keys.IsKeyDown(Keys.B)) buttons |= Buttons.B;
            if (keys.IsKeyDown(Keys.X)) buttons |= Buttons.X;
            if (keys.IsKeyDown(Keys.Y)) buttons |= Buttons.Y;
            if (keys.IsKeyDown(Keys.Enter)) buttons |= Buttons.Start;
            if (keys.IsKeyDown(Keys.Escape)) buttons |= Buttons.Back;
            if (keys.IsKeyDown(Keys.Q)) buttons |= Buttons.LeftShoulder;

            Vector2 stick = new Vector2((keys.IsKeyDown(Keys.Right) ? 1 : 0) - (keys.IsKeyDown(Keys.Left) ? 1 : 0),
                                        (keys.IsKeyDown(Keys.Up) ? 1 : 0) - (keys.IsKeyDown(Keys.Down) ? 1 : 0));
            GamePadDPad dpad = new GamePadDPad(keys.IsKeyDown(Keys.Up) ? ButtonState.Pressed : ButtonState.Released,
                                               keys.IsKeyDown(Keys.Down) ? ButtonState.Pressed : ButtonState.Released,
                                               keys.IsKeyDown(Keys.Left) ? ButtonState.Pressed : ButtonState.Released,
                                               keys.IsKeyDown(Keys.Right) ? ButtonState.Pressed : ButtonState.Released);

            return new GamePadState(new GamePadThumbSticks(stick, Vector2.Zero), new GamePadTriggers(0, 0), new GamePadButtons(buttons), dpad);
        }
    }
}
