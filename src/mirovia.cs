namespace RAID
{
    /// <summary>
    /// The cover gallery's state: the centred cover, the slide in progress and the zoom.
    /// </summary>
    class mirovia
    {
        public bool A_Pressed;
        public bool B_Pressed;
        public bool Is_Zoomed;

        public int Image;
        public int Width;
        public float Scale;

        public int Move_Duration;
        public int Move_Speed;
        public int Move_Amount;
        /// <summary>
        /// The slide's length and the spacing of the covers in pixels; a whole multiple of both
        /// speeds.
        /// </summary>
        public int Duration_Max = 200;
        public int Speed_Dpad = 20;
        public int Speed_LS = 10;

        public float Zoom_Timer;
        public float Zoom_Timer_Max = 15;
    }
}
