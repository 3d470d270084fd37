/*
 * File kinds numbered in declaration order from Unknown = 0, so Efi is 3 and Efi2 is 4. Five of
 * them carry a Description text.
 */
using System.ComponentModel;

namespace GaltaLio.Models
{
	public enum FileExtension
	{
		Unknown = 0,
		[Description("EncryptedMemoryImage")]
		Emi,
		[Description("ConfigurationMemoryImage")]
		Cmi,
		Efi, Efi2,
		Efiz,
		[Description("LogFile")]
		Log,
		[Description("CommaSeparatedValues")]
		Csv,
		[Description("EncryptedLogFile")]
		Elg,
		Tmp
	}
}
