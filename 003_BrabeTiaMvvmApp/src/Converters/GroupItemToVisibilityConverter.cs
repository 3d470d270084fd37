/*
 * Decides whether a list group item shows: a ModelGroup collapses when its group id is the lowest
 * of its used group ids, and any other item collapses when its group id is 0.
 */
using System;
using System.Globalization;
using System.Linq;
using GaltaLio.Domain;
using GaltaLio.Models;
using MvvmCross.Plugin.Visibility;
using MvvmCross.UI;

namespace BrabeTia.MvvmApp.Converters
{
    public class GroupItemToVisibilityConverter : MvxBaseVisibilityValueConverter<IListGroupItem>
    {
        protected override MvxVisibility Convert(IListGroupItem value, object parameter, CultureInfo culture)
        {
            if (value is ModelGroup modelGroup)
            {
                // Example: with UsedGroupIds {2, 5}, GroupId 2 gives Collapsed and GroupId 5 gives
                // Visible.
                return modelGroup.UsedGroupIds.Min() != value.GroupId ? MvxVisibility.Visible : MvxVisibility.Collapsed;
            }

            return value.GroupId != 0 ? MvxVisibility.Visible : MvxVisibility.Collapsed;
        }
    }
}
