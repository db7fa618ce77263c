/*
 * Drives the driver's PaperSourceMgr against the spool-folder Co460 and checks which position it
 * feeds from, which coding options it picks, how chained stackers fall over, and how GParam saves
 * and reloads its settings. Each instance points GDEVICE_SPOOL at a new folder and loads tickets
 * by writing position files, so no test sees another's tickets. Code gets a ticket as the driver
 * does and returns the first line of the newest .prn file, which names the ticket, its source and
 * the options.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using GDevice;
using GDrvCoUnlimited;
using TorvoZo.Oss.Devices;
using Xunit;
using EPaperSource = GDevice.GDeclaration.EPaperSource;
using Position = TorvoZo.Oss.Devices.Co460.TransportPosition;

/// <summary>
/// The driver's paper-source choices on the stand-in CO460 (its folder in a spool folder of its own),
/// and its recycle settings in an ini file.
/// </summary>
public class CoderTests : IDisposable
{
	private readonly string _spool = Path.Combine(Path.GetTempPath(), "cotest" + Guid.NewGuid().ToString("N").Substring(0, 8));
	private readonly GGDrvCoUnlimited _driver = new GGDrvCoUnlimited(new GPrinter());
	private readonly PaperSourceMgr _manager;

	public CoderTests()
	{
		// Must run before Co460 is built: its constructor reads GDEVICE_SPOOL once to choose and
		// create its folder.
		Environment.SetEnvironmentVariable("GDEVICE_SPOOL", _spool);
		_driver.co460 = new Co460("CO460");
		_manager = new PaperSourceMgr(_driver, true);
	}

	public void Dispose()
	{
		Directory.Delete(_spool, true);
	}

	private void Load(Position source, params string[] tickets)
	{
		// Overwrites the whole source file; Co460 takes tickets from its top, so they come out in
		// the given order.
		File.WriteAllLines(Path.Combine(_spool, "CO460", source + ".txt"), tickets);
	}

	/// <summary>Gets a ticket as the driver does, codes it, and answers what the coder wrote of it.</summary>
	private string Code(EPaperSource source, int order = 0, int quantity = 1)
	{
		_manager.GetTicket(source, order, quantity, true);
		_driver.co460.Code(_manager.SourcePosition, _manager.CodingOptions, "");
		// Max of the paths picks the newest file because the numbers in the names are zero-padded
		// to four digits.
		return File.ReadAllLines(Directory.GetFiles(Path.Combine(_spool, "CO460"), "*.prn").Max())[0];
	}

	[Fact]
	public void StandardSourceMovesNothing()
	{
		Load(Position.Position_7, "A");
		_manager.GetTicket(EPaperSource.STANDARD, 0, 1, true);
		Assert.Equal(Co460.CodingOptions.OptionNone, _manager.CodingOptions);
		Assert.Equal(Position.Position_0, _manager.SourcePosition);
		// STANDARD maps to the read position itself, so nothing is transported there and the
		// ticket loaded in stacker 1 stays put.
		Assert.False(Co460.CardPositions.IsTicketInReadPosition(_driver.co460.GetCardPositions()));
	}

	[Fact]
	public void LeporelloBatchIsCutAfterItsLastTicket()
	{
		Load(Position.Position_12, "L1", "L2", "L3");
		Assert.Equal("Ticket L1 from Position_12, OptionNone", Code(EPaperSource.LEPORELLO2, 0, 3));
		Assert.Equal("Ticket L2 from Position_12, OptionNone", Code(EPaperSource.LEPORELLO2, 1, 3));
		// Only the last ticket of the batch, order 2 of quantity 3, is coded with
		// OptionSkipAndCut0.
		Assert.Equal("Ticket L3 from Position_12, OptionSkipAndCut0", Code(EPaperSource.LEPORELLO2, 2, 3));
	}

	[Fact]
	public void ChainedStackersFallOverOnPaperOutThenFail()
	{
		Load(Position.Position_7, "A");
		Load(Position.Position_8, "B", "C");
		Assert.StartsWith("Ticket A from Position_7", Code(EPaperSource.ALLSTACK));
		Assert.StartsWith("Ticket B from Position_8", Code(EPaperSource.ALLSTACK));
		// Stacker 1 ran empty: it is skipped, though reloaded, until stacker 2 runs empty too.
		Load(Position.Position_7, "D");
		Assert.StartsWith("Ticket C from Position_8", Code(EPaperSource.ALLSTACK));
		Assert.StartsWith("Ticket D from Position_7", Code(EPaperSource.ALLSTACK));
		// With both stackers empty, the PAPER_OUT raised by Co460 reaches the caller.
		Assert.Equal(DeviceErrorCode.PAPER_OUT, Assert.Throws<DeviceException>(() => Code(EPaperSource.ALLSTACK)).Error);
	}

	[Fact]
	public void FrontFeed()
	{
		Load(Position.Position_2, "F");
		Load(Position.Position_7, "A");
		// The front source is used even though stacker 1 is loaded.
		Assert.StartsWith("Ticket F from Position_2", Code(EPaperSource.FRONT));
	}

	[Fact]
	public void ParamKeepsEachSettingAndRecyclesPerSource()
	{
		var recycle = new Dictionary<EPaperSource, string> {
			{ EPaperSource.STANDARD, "RecycleUp" }, { EPaperSource.FRONT, "RecycleFront" }, { EPaperSource.BAG, "RecycleStack1" },
			{ EPaperSource.STACKERREJECT1, "RecycleStack2" }, { EPaperSource.STACKERREJECT2, "RecycleStack3" }, { EPaperSource.STACK1, null } };
		Directory.CreateDirectory(_spool);
		var config = new GBasic.GConfig(Path.Combine(_spool, "GDrvCoUnlimited.ini"));
		FieldInfo[] settings = typeof(GParam).GetFields().Where(f => f.FieldType == typeof(bool)).ToArray();
		// Each bool field is one setting; the count makes the test fail when one is added or
		// removed.
		Assert.Equal(8, settings.Length);
		foreach (FieldInfo setting in settings)
		{
			var param = new GParam();
			foreach (FieldInfo f in settings) f.SetValue(param, f == setting);
			Assert.True(param.Save(config));
			var loaded = new GParam(config);
			foreach (FieldInfo f in settings) Assert.Equal(f == setting, f.GetValue(loaded));
			// A source auto-recycles only when the setting named for it is the one set; STACK1 has
			// no setting, so it never does.
			foreach (var r in recycle) Assert.Equal(r.Value == setting.Name, loaded.IsAutoRecycle(r.Key));
		}
	}
}
