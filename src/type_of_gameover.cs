/*
 * Tells apart the two game-over causes: player death or a hostage killed.
 */
namespace RAID
{
    enum type_of_gameover
    {
        YouDied,
        HostageKilled
    }
}
