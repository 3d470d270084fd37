/*
 * A messenger message that carries a string array of arguments and a FileExtension value, both
 * fixed at construction, for whichever subscriber handles it.
 */
using GaltaLio.Models;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
    public class LoadConfigFromArgsMessage : MvxMessage
    {
        public string[]     StartupArgs   { get; }
        public FileExtension FileExtension { get; }

        public LoadConfigFromArgsMessage(object sender, string[] args, FileExtension fileExtension) : base(sender)
        {
            StartupArgs   = args;
            FileExtension = fileExtension;
        }
    }
}
