// Stand-in for XNA's Video and VideoPlayer (the promotional video on the pause screen, an advert),
// which MonoGame does not implement on DesktopGL: a video is its frame size, read from
// Content/Ranger.xnb, and the player shows a blank frame of that size.
using System;
using Microsoft.Xna.Framework.Content;
using Microsoft.Xna.Framework.Graphics;

namespace Microsoft.Xna.Framework.Media
{
    public class Video
    {
        internal GraphicsDevice GraphicsDevice;

        public int Width { get; }

        public int Height { get; }

        internal Video(GraphicsDevice graphicsDevice, int width, int height)
        {
            GraphicsDevice = graphicsDevice;
            Width = width;
            Height = height;
        }
    }

    public class VideoStandInReader : ContentTypeReader<Video>
    {
        protected override Video Read(ContentReader input, Video existingInstance)
        {
            IGraphicsDeviceService graphics = (IGraphicsDeviceService)input.ContentManager.ServiceProvider.GetService(typeof(IGraphicsDeviceService));
            return new Video(graphics.GraphicsDevice, input.ReadInt32(), input.ReadInt32());
        }
    }

    public class VideoPlayer
    {
        Video video;
        Texture2D frame;

        public MediaState State { get; private set; } = MediaState.Stopped;

        public float Volume { get; set; } = 1;

        public void Play(Video video)
        {
            this.video = video;
            State = MediaState.Playing;
        }

        public void Stop()
        {
            State = MediaState.Stopped;
        }

        public Texture2D GetTexture()
        {
            if (frame == null || frame.Width != video.Width || frame.Height != video.Height)
            {
                Color[] black = new Color[video.Width * video.Height];
                Array.Fill(black, Color.Black);
                frame = new Texture2D(video.GraphicsDevice, video.Width, video.Height);
                frame.SetData(black);
            }
            return frame;
        }
    }
}
