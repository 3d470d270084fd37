/*
 * Messenger message naming a left menu entry by its MenuItemType, with an optional list item to
 * select within it.
 */
using BrabeTia.MvvmApp.Models.MenuModels;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class LeftMenuSelectMessage : MvxMessage
	{
		public MenuItemType MenuItemToSelect { get; set; }
		public object ListItemToSelect { get; set; }

		public LeftMenuSelectMessage(object sender, MenuItemType menuItem) : base(sender)
		{
			MenuItemToSelect = menuItem;
		}

		/// <summary>
		/// Chains to the two-argument constructor and then sets the list item. When only that
		/// shorter constructor is used, ListItemToSelect stays null.
		/// </summary>
		public LeftMenuSelectMessage(object sender, MenuItemType menuItem, object listItem) : this(sender, menuItem)
		{
			ListItemToSelect = listItem;
		}
	}
}
