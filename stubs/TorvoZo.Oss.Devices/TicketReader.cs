// Stand-in for the keycard and ticket readers of TorvoZo.Oss.Devices (TicketReaderFamily) and for the
// serial port a key-detector reader answers on. There is no reader here: its folder is
// <GDEVICE_SPOOL or tmp/GDeviceSpool>/<port> (e.g. COM3). A card lies on the reader while card.txt of
// that folder exists: its first line holds the card's chip id and serial number ("3 12345678" or
// "3-12345678"), which the reader answers as the card's RomId (3 bytes of chip id, then 6 of serial
// number, big-endian). Each command sent to the reader is added to commands.txt.
namespace TorvoZo.Oss.Devices
{
	using System;
	using System.IO;

	public class TicketReaderFamily
	{
		private readonly string _port;

		public TicketReaderFamily(string port)
		{
			_port = port;
		}

		public ReaderPort Communication { get; private set; }

		public void Connect()
		{
			Communication = new ReaderPort(_port);
			Communication.Open();
		}
	}

	public class ReaderPort
	{
		private readonly string _folder;

		public ReaderPort(string port)
		{
			string spool = Environment.GetEnvironmentVariable("GDEVICE_SPOOL");
			if (string.IsNullOrEmpty(spool)) spool = Path.Combine(Path.GetTempPath(), "GDeviceSpool");
			_folder = Path.Combine(spool, port);
		}

		public void Open()
		{
			Directory.CreateDirectory(_folder);
		}

		public void Send(string command)
		{
			File.AppendAllText(Path.Combine(_folder, "commands.txt"), command + Environment.NewLine);
		}

		/// <summary>The RomId of the card on the reader; null with no card.</summary>
		public byte[] ReadRomId()
		{
			string card = Path.Combine(_folder, "card.txt");
			string[] lines = File.Exists(card) ? File.ReadAllLines(card) : new string[0];
			if (lines.Length == 0) return null;
			string[] parts = lines[0].Split(new[] { ' ', '-', ',' }, StringSplitOptions.RemoveEmptyEntries);
			if (parts.Length < 2) return null;
			ulong chip = ulong.Parse(parts[0]), serial = ulong.Parse(parts[1]);
			byte[] romId = new byte[9];
			for (int i = 0; i < 3; i++) romId[2 - i] = (byte)(chip >> (8 * i));
			for (int i = 0; i < 6; i++) romId[8 - i] = (byte)(serial >> (8 * i));
			return romId;
		}
	}
}
