/*
 * Messenger message passing one temp file model from the sender to subscribers. The model is set
 * at construction and can be replaced afterwards.
 */
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class InitializeTempFileMessage : MvxMessage
	{
		public TempFileModel TempFileModel { get; set; }

		public InitializeTempFileMessage(object sender, TempFileModel tempFileModel) : base(sender)
		{
			TempFileModel = tempFileModel;
		}
	}
}
