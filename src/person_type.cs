/*
 * Lists the kinds of people: two SWAT roles, hostiles and innocents.
 */
namespace RAID
{
    enum person_type
    {
        SWAT_Breach,
        SWAT_Clear,
        Hostile,
        Innocent
    }
}
