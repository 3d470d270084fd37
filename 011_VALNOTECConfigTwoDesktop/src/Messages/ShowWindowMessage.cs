/*
 * A messenger message that carries the element to show. Constructing it adds that element, cast
 * with as to MvxWindow, to MainWindowHelper.OpenWindows, matching the removal done by
 * CloseWindowMessage.
 */
using System.Windows;
using VALNOTEC.Config.Two.Desktop.Utils;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
	public class ShowWindowMessage : MvxMessage
	{
		public FrameworkElement FrameworkElement { get; }

		public ShowWindowMessage(object sender, FrameworkElement frameworkElement) : base(sender)
		{
			FrameworkElement = frameworkElement;

			//--- Adicionar o ecrã à lista de ecrãs abertos
			MainWindowHelper.OpenWindows.Add(frameworkElement as MvxWindow);
		}
	}
}
