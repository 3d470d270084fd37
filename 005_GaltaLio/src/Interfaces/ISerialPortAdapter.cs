/*
 * Abstracts a byte-level serial port: read and write timeouts, open, close and clear, reads and
 * writes of raw bytes, and flags for being open or still opening.
 */
namespace GaltaLio.Interfaces
{
	public interface ISerialPortAdapter
	{
		int WriteTimeout { get; set; }
		int ReadTimeout { get; set; }
		byte[] Read(int bytesToRead);
		byte[] Read();
		void Write(byte[] buffer);
		void OpenPort();
		void Close();
		void Clear();
		bool IsOpen { get; }
		bool IsOpening { get; }
	}
}
