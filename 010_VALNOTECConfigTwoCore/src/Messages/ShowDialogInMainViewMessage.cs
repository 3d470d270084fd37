/*
 * Messenger message carrying a header, body text and alert flag for a dialog shown in the main
 * view.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
	public class ShowDialogInMainViewMessage : MvxMessage
	{
		public string Header { get; set; }
		public string Text { get; set; }
		public bool IsAlert { get; set; }

		/// <summary>
		/// With this overload, IsAlert keeps its default value of false.
		/// </summary>
		public ShowDialogInMainViewMessage(object sender, string header, string text) : base(sender)
		{
			Header = header;
			Text = text;
		}

		public ShowDialogInMainViewMessage(object sender, string header, string text, bool isAlert) : base(sender)
		{
			Header = header;
			Text = text;
			IsAlert = isAlert;
		}
	}

}
