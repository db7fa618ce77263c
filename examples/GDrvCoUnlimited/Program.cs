using System;
using System.Collections.Generic;
using System.IO;
using GDevice;
using Microsoft.Win32;

/// <summary>
/// The Unlimited coder driver on a workstation of its own (a folder in the temporary folder): one
/// coder of the type whose driver is GDrvCoUnlimited.GGDrvCoUnlimited (the stand-in CO460 of
/// stubs/TorvoZo.Oss.Devices), company SKI whose support DAY is taken from the stackers (stacker 1,
/// then stacker 2). Stacker 1 holds two tickets and stacker 2 two; a request of three tickets is
/// coded. Prints the coded tickets and what each stacker still holds.
/// </summary>
static class Program
{
	const string General = @".Default\Software\IXNOREL\GENERAL";
	const string Dsn = "GDrvCoUnlimitedExample";

	static int Main()
	{
		string root = Path.Combine(Path.GetTempPath(), "gdrvcounlimited-example");
		if (Directory.Exists(root)) Directory.Delete(root, true);
		Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(root, "Spool"));
		var saved = new Dictionary<string, object>();
		using (RegistryKey key = Registry.Users.CreateSubKey(General))
			foreach (string name in new[] { "G7Path", "GPath", "GLocalPath" })
			{
				saved[name] = key.GetValue(name);
				key.SetValue(name, root);
			}
		try
		{
			return Run(root);
		}
		finally
		{
			using (RegistryKey key = Registry.Users.CreateSubKey(General))
				foreach (var s in saved)
					if (s.Value == null) key.DeleteValue(s.Key, false); else key.SetValue(s.Key, s.Value);
			new GDevGlobal().GDev.DisconnectDB();
			GBasic.GDsn.GetDSN(Dsn)?.Delete();
		}
	}

	static int Run(string root)
	{
		// GDevice.ini as shipped, with the coder CO460 for company SKI's support DAY, taken from the stackers.
		Directory.CreateDirectory(Path.Combine(root, "LocalIni"));
		string ini = Path.Combine(root, "LocalIni", "GDevice.ini");
		File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GDevice.ini"), ini);
		var config = new GBasic.GConfig(ini);
		config.WriteString("Database", "DSN", Dsn);
		config.WriteInteger("Device", "NumberOfPrinter", 1);
		config.WriteInteger("Printer1", "Type", (short)GDeclaration.EPrinterType.Other);
		config.WriteString("Printer1", "Name", "CO460");
		config.WriteInteger("Device", "NumberOfCompany", 1);
		config.WriteString("Company1", "Company", "SKI");
		config.WriteString("Company1", "DAY", "1," + (int)GDeclaration.EPaperSource.ALLSTACK);

		// The printer type, as the installation puts it in GDevice.MDB.
		GBasic.GDsn.MakeDsnAccess(Dsn, Path.Combine(root, "DB", "GDevice.MDB")).Save(false);
		using (var db = new GBasic.GMDB())
		{
			if (!db.Init(Dsn)) return Fail("GDevice.MDB");
			db.ExecuteQueryWithParameters("INSERT INTO PrinterType (Code, Label, Driver) VALUES (@p0, @p1, @p2)", (int)GDeclaration.EPrinterType.Other, "Unlimited coder", "GDrvCoUnlimited.GGDrvCoUnlimited");
		}

		// The coder's stackers: 1 (Position_7) holds two blank tickets, 2 (Position_8) two.
		string coder = Path.Combine(root, "Spool", "CO460");
		Directory.CreateDirectory(coder);
		File.WriteAllLines(Path.Combine(coder, "Position_7.txt"), new[] { "S1-001", "S1-002" });
		File.WriteAllLines(Path.Combine(coder, "Position_8.txt"), new[] { "S2-001", "S2-002" });

		GGDevice gdev = new GDevGlobal().GDev;
		if (!gdev.Init()) return Fail("GDevice.Init");
		GDSupport support = GDSupport.Find("SKI", "DAY", GDeclaration.SupportTypeEnum.EPrintSupport);
		if (support == null) return Fail("support SKI DAY");
		Console.WriteLine("Support SKI/DAY -> printer " + support.PrinterCode + " (" + support.Printer.PrinterName + "), source " + support.PaperSource);

		var request = new GRequest();
		request.CashDeskCode.Value = "C1";
		request.CompanyCode.Value = "SKI";
		request.Code.Value = "DAY-0001";
		request.LocalPrinterCode = support.PrinterCode;
		request.PaperSource = support.PaperSource;
		request.Quantity = 3;
		request.RFields.Add(new GRField { FieldType = GDeclaration.EFieldType.eString, Info = "Day pass", XPos = 10, YPos = 20 });
		if (!request.AddNew()) return Fail("GRequest.AddNew");
		GTskPrinting.StartTskPrinting();
		bool coded = request.WaitingStatus("DAY", support.Printer.PrinterName, support.PrinterCode);
		Console.WriteLine("Request " + request.BuildFileName() + ": " + request.Status + ", " + request.NumberOfPrinted + " coded");

		Console.WriteLine("The coder's folder:");
		string[] files = Directory.GetFiles(coder);
		Array.Sort(files, StringComparer.Ordinal);
		foreach (string file in files)
			Console.WriteLine("--- " + Path.GetFileName(file) + Environment.NewLine + File.ReadAllText(file));
		return coded ? 0 : 1;
	}

	static int Fail(string what)
	{
		Console.WriteLine(what + " failed: " + GBasic.GBGlobal.GB.Error.ToString());
		return 1;
	}
}
