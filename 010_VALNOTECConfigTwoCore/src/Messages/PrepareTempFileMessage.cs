/*
 * Messenger message carrying a temp file model. Its shape is the same as
 * InitializeTempFileMessage, but subscribers tell the two apart by type.
 */
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class PrepareTempFileMessage : MvxMessage
	{
		public TempFileModel TempFileModel { get; set; }

		public PrepareTempFileMessage(object sender, TempFileModel tempFileModel) : base(sender)
		{
			TempFileModel = tempFileModel;
		}
	}
}
