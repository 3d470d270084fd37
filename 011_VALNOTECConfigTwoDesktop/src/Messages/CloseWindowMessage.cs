/*
 * A messenger message that carries the element to close. Constructing it already removes that
 * element, cast with as to MvxWindow, from MainWindowHelper.OpenWindows, before it is ever
 * published.
 */
using System.Windows;
using VALNOTEC.Config.Two.Desktop.Utils;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
	public class CloseWindowMessage : MvxMessage
	{
		public FrameworkElement FrameworkElement { get; }
		public CloseWindowMessage(object sender, FrameworkElement frameworkElement) : base(sender)
		{
			FrameworkElement = frameworkElement;

			//--- Retirar o ecrã da lista de ecrãs abertos
			MainWindowHelper.OpenWindows.Remove(frameworkElement as MvxWindow);
		}
	}
}
