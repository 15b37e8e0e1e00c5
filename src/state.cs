namespace RAID
{
    /// <summary>
    /// The screens; FadeScreen runs an init for Title, Play and MIROVIA.
    /// </summary>
    enum state
    {
        Load,
        Title,
        Play,
        MIROVIA,
        Splash
    }
}
