/*
 * Messenger message carrying a file name, named for an application update.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class UpdateApplicationMessage : MvxMessage
	{
		public string FileName { get; set; }
		
		public UpdateApplicationMessage(object sender, string fileName) : base(sender)
		{
			FileName = fileName;
		}
	}
}
