/*
 * A messenger message that carries a BitmapImage. Unlike the other messages, its property can
 * still be set after construction.
 */
using System.Windows.Media.Imaging;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
	public class NewImageMessage : MvxMessage
	{
		public BitmapImage BitmapImage { get; set; }

		public NewImageMessage(object sender, BitmapImage bitmapImage) : base(sender)
		{
			BitmapImage = bitmapImage;
		}
	}
}
