/*
 * An MvvmCross messenger message that carries only its sender, so subscribers react to its type
 * alone.
 */
using System.Windows;
using VALNOTEC.Config.Two.Desktop.Utils;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
	public class CloseAllDialogsMessage : MvxMessage
	{
		public CloseAllDialogsMessage(object sender) : base(sender)
		{
		}
	}
}
