// Stand-in for the CO460 ticket coder of TorvoZo.Oss.Devices. There is no coder here: its folder is
// <GDEVICE_SPOOL or tmp/GDeviceSpool>/<device name> (stubs/Winspool's folders). Each paper source
// (Position_0 the standard feed to the read position, Position_2 front, Position_7 to 9 stackers 1 to 3,
// Position_11 and 12 leporellos 1 and 2) holds the
// blank tickets listed in <position>.txt, one a line, taken from the top; an empty or missing file is
// out of paper (PAPER_OUT). A ticket moved inside the coder stays at its position until it is moved
// again or coded; each coded ticket is written to <nnnn>-ticket.prn (the ticket, its source, the coding
// options, then the data).
namespace TorvoZo.Oss.Devices
{
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Linq;

	public enum DeviceErrorCode
	{
		PAPER_OUT = 1,
	}

	public class DeviceException : Exception
	{
		public DeviceException(DeviceErrorCode error) : base("CO460: " + error)
		{
			Error = error;
		}

		public DeviceErrorCode Error { get; private set; }
	}

	public class Co460
	{
		public enum TransportPosition { NotDefined = -1, Position_0 = 0, Position_2 = 2, Position_7 = 7, Position_8 = 8, Position_9 = 9, Position_11 = 11, Position_12 = 12 }
		public enum TransportOptions { Option_0, Option_1 }
		public enum CodingOptions { OptionNone, OptionNoPositioning, OptionSkipAndCut0 }

		/// <summary>The positions inside the coder that hold a ticket.</summary>
		public class CardPositions
		{
			internal readonly HashSet<TransportPosition> Held;

			internal CardPositions(IEnumerable<TransportPosition> held)
			{
				Held = new HashSet<TransportPosition>(held);
			}

			public static bool IsTicketInReadPosition(CardPositions cpos) { return cpos.Held.Contains(TransportPosition.Position_0); }
			public static bool IsTicketInLeporello1Position(CardPositions cpos) { return cpos.Held.Contains(TransportPosition.Position_11); }
			public static bool IsTicketInLeporello2Position(CardPositions cpos) { return cpos.Held.Contains(TransportPosition.Position_12); }
		}

		private readonly string _folder;
		private readonly Dictionary<TransportPosition, string> _inside = new Dictionary<TransportPosition, string>();

		public Co460(string deviceName)
		{
			string spool = Environment.GetEnvironmentVariable("GDEVICE_SPOOL");
			if (string.IsNullOrEmpty(spool)) spool = Path.Combine(Path.GetTempPath(), "GDeviceSpool");
			_folder = Path.Combine(spool, deviceName);
			Directory.CreateDirectory(_folder);
		}

		public CardPositions GetCardPositions()
		{
			return new CardPositions(_inside.Keys);
		}

		/// <summary>Moves the ticket at from (or the top ticket of that source) to to.</summary>
		public void Transport(TransportPosition from, TransportPosition to, TransportOptions options)
		{
			_inside[to] = Take(from);
		}

		/// <summary>Codes the ticket at the read position, fed first from source unless that is the read position; the ticket leaves the coder.</summary>
		public void Code(TransportPosition source, CodingOptions options, string data)
		{
			if (source != TransportPosition.Position_0) Transport(source, TransportPosition.Position_0, TransportOptions.Option_0);
			string ticket = Take(TransportPosition.Position_0);
			int n = Directory.GetFiles(_folder, "*.prn").Length + 1;
			File.WriteAllText(Path.Combine(_folder, n.ToString("0000") + "-ticket.prn"), "Ticket " + ticket + ", " + options + Environment.NewLine + data);
		}

		private string Take(TransportPosition from)
		{
			string ticket;
			if (_inside.TryGetValue(from, out ticket))
			{
				_inside.Remove(from);
				return ticket;
			}
			string file = Path.Combine(_folder, from + ".txt");
			List<string> tickets = File.Exists(file) ? File.ReadAllLines(file).Where(t => t.Trim() != "").ToList() : new List<string>();
			if (tickets.Count == 0) throw new DeviceException(DeviceErrorCode.PAPER_OUT);
			File.WriteAllLines(file, tickets.Skip(1));
			return tickets[0] + " from " + from;
		}
	}
}
