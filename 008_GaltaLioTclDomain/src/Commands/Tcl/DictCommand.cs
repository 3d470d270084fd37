/*
 * Builds a Tcl dict command line for one operation, variable and key; the enum values carry the
 * Description strings get and exists.
 */
using System.ComponentModel;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    public class DictCommand : ITclCommand
    {
        public enum DictOperationType
        {
            [Description("get")]
            Get,
            
            [Description("exists")]
            Exists
        }
        
        public DictOperationType Type { get; }
        public string DictionaryVariable { get; }
        public string Key { get; }
        
        public DictCommand(DictOperationType type, string dictionaryVariable, string key)
        {
            Type = type;
            DictionaryVariable = dictionaryVariable;
            Key = key;
        }
        
        /// <summary>
        /// Parts are joined with single spaces and no quoting, and the line ends in a newline.
        /// </summary>
        public string ToTcl() => "dict " + Type.GetAttributeDescription() + " " + DictionaryVariable + " " + Key + "\n";
    }
}
