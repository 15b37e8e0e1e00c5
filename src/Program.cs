namespace RAID
{
    /// <summary>
    /// The main class.
    /// </summary>
    internal static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        /// <param name="args">Command-line arguments.</param>
        private static void Main(string[] args)
        {
            // Disposing the game releases its graphics and audio resources when Run returns.
            using (Game1 game = new Game1())
            {
                game.Run();
            }
        }
    }
}
