/*
 * Plain data for one GamerServices message box: owning player, title, text, button labels, icon,
 * status flags and an asynchronous result.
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

namespace RAID
{
    class error
    {
        public PlayerIndex Player;
        
        public bool Requested;
        public bool Show;
        public bool Warned;
        public bool No_Load;

        /// <summary>
        /// This field, Buttons and both strings start null because nothing here creates them.
        /// </summary>
        public IAsyncResult Result;

        public string Title;
        public string Text;

        public List<string> Buttons;

        public MessageBoxIcon Alert;
    }
}
