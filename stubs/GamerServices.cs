// Stand-in for XNA's GamerServices (the console's Guide, profiles and marketplace), which MonoGame
// lacks. One local profile is signed in on pad one, not on LIVE and without purchase rights; the
// game answers as unpaid (trial). Message boxes are MonoGame's own.
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using Microsoft.Xna.Framework.Storage;

namespace Microsoft.Xna.Framework.GamerServices
{
    public enum MessageBoxIcon { Alert, Warning }

    public enum NotificationPosition { BottomCenter }

    public static class Guide
    {
        /// <summary>
        /// Unpaid: nothing here buys the game; only a test's own call sets this false.
        /// </summary>
        public static bool IsTrialMode { get; internal set; } = true;

        public static NotificationPosition NotificationPosition { get; set; }

        public static bool IsVisible => Input.MessageBox.IsVisible;

        /// <summary>
        /// There is no marketplace: nothing is bought and nothing changes.
        /// </summary>
        public static void ShowMarketplace(PlayerIndex player) { }

        public static void ShowSignIn(int paneCount, bool onlineOnly)
        {
            Gamer.SignedInGamers.SignIn();
        }

        public static IAsyncResult BeginShowMessageBox(PlayerIndex player, string title, string text, IEnumerable<string> buttons, int focusButton, MessageBoxIcon icon, AsyncCallback callback, object state)
        {
            return Input.MessageBox.Show(title, text, buttons);
        }

        public static int? EndShowMessageBox(IAsyncResult result)
        {
            return ((Task<int?>)result).Result;
        }

        /// <summary>
        /// MonoGame has no on-screen keyboard on the desktop: the default text is accepted at once.
        /// </summary>
        public static IAsyncResult BeginShowKeyboardInput(PlayerIndex player, string title, string description, string defaultText, AsyncCallback callback, object state)
        {
            return Task.FromResult(defaultText);
        }

        public static string EndShowKeyboardInput(IAsyncResult result)
        {
            return ((Task<string>)result).Result;
        }

        /// <summary>
        /// The one local storage device is chosen at once.
        /// </summary>
        public static IAsyncResult BeginShowStorageDeviceSelector(PlayerIndex player, AsyncCallback callback, object state)
        {
            return Task.FromResult(new StorageDevice());
        }

        public static StorageDevice EndShowStorageDeviceSelector(IAsyncResult result)
        {
            return ((Task<StorageDevice>)result).Result;
        }
    }

    public class Gamer
    {
        public string Gamertag { get; internal set; }

        public static SignedInGamerCollection SignedInGamers { get; } = new SignedInGamerCollection();
    }

    public class SignedInGamer : Gamer
    {
        public bool IsGuest => false;

        public bool IsSignedInToLive => false;

        public GamerPrivileges Privileges { get; } = new GamerPrivileges();
    }

    public class GamerPrivileges
    {
        public bool AllowPurchaseContent => false;
    }

    /// <summary>
    /// The local profile, named after this machine's user, on pad one; the other pads have nobody.
    /// </summary>
    public class SignedInGamerCollection
    {
        SignedInGamer one;

        internal SignedInGamerCollection()
        {
            SignIn();
        }

        internal void SignIn()
        {
            one = new SignedInGamer { Gamertag = Environment.UserName };
        }

        public SignedInGamer this[PlayerIndex index] => index == PlayerIndex.One ? one : null;
    }

    public class GamerServicesComponent : GameComponent
    {
        public GamerServicesComponent(Game game) : base(game) { }
    }
}
