/*
 * User categories with values 0 to 4. NoDisarm's Description is ArmingOnly, and Guest has no
 * Description attribute.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Users
{
    public enum UserCategoryType
    {
        [Description("RegularUser")]
        Regular = 0,

        [Description("Admin")]
        Administrator,

        [Description("ArmingOnly")]
        NoDisarm,

        [Description("Installer")]
        Installer,

        // Members that no name above stands for.
        Guest = 4
    }
}
