[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GDrvCoUnlimited.Tests")]

namespace GDrvCoUnlimited
{
	using System;
	using System.IO;
	using GBasicCS;
	using GDevice;
	using TorvoZo.Oss.Devices;

	/// <summary>
	/// GDevice driver of the Unlimited ticket coder (CO460), named by its printer type's Driver
	/// "GDrvCoUnlimited.GGDrvCoUnlimited". Each ticket of a request is taken from the request's paper
	/// source (PaperSourceMgr) and coded with the request's fields. The recycle settings are [Param] of
	/// GDrvCoUnlimited.ini, beside GDevice.ini.
	/// </summary>
	public class GGDrvCoUnlimited : GPrinterDriver
	{
		internal Co460 co460;
		private PaperSourceMgr _paperSourceMgr;
		private GBasic.GConfig _config;
		private GParam _param;

		public GGDrvCoUnlimited(GPrinter printer) : base(printer)
		{
		}

		public override bool Init(bool bBatchMode, ref string errorMsg)
		{
			if (!GGlobal.GDev.Init())
			{
				errorMsg = GGlobal.GB.Error.ToString();
				return false;
			}
			_config = new GBasic.GConfig(Path.Combine(Path.GetDirectoryName(GGlobal.GDev.Config.Filename), "GDrvCoUnlimited.ini"));
			_param = new GParam(_config);
			co460 = new Co460(Printer.PrinterName);
			// Cut -1: the printer never cuts a batch.
			_paperSourceMgr = new PaperSourceMgr(this, Printer.Cut != -1);
			return true;
		}

		/// <summary>Saves the recycle settings to the driver's ini and reads them back.</summary>
		public override bool ConfigureAndTest(bool allowConfig)
		{
			if (allowConfig && !_param.Save(_config))
				return false;
			_param = new GParam(_config);
			return true;
		}

		/// <summary>
		/// Codes the request's remaining tickets, each one taken from its paper source; a device error
		/// (such as every stacker out of paper) stops the request with EprintingError.
		/// </summary>
		public override GDeclaration.ERequestStatus Edit(GRequest Request, ref string StringToPrint)
		{
			StringToPrint = "";
			for (int p = Request.NumberOfPrinted + 1; p <= Request.Quantity; p++)
			{
				string data = "Request " + Request.BuildFileName() + " copy " + p + "/" + Request.Quantity + Environment.NewLine;
				GRField field = new GRField();
				for (bool found = Request.FindFirstField(ref field); found; found = Request.FindNextField(ref field))
					data += field.FieldType + ": " + field.Info + Environment.NewLine;
				try
				{
					_paperSourceMgr.GetTicket(Request.PaperSource, p - 1, Request.Quantity, true);
					co460.Code(_paperSourceMgr.SourcePosition, _paperSourceMgr.CodingOptions, data);
				}
				catch (DeviceException ex)
				{
					GGlobal.Trace(TraceLevel.Error, "{0}: {1}", Request.BuildFileName(), ex.Message);
					Request.Status = GDeclaration.ERequestStatus.EprintingError;
					Request.UpdateInProcess();
					return Request.Status;
				}
				StringToPrint += data;
				Request.NumberOfPrinted = (short)p;
				Request.Status = p < Request.Quantity ? GDeclaration.ERequestStatus.Eprinting : GDeclaration.ERequestStatus.Eok;
				Request.UpdateInProcess();
			}
			return Request.Status;
		}

		public override GDeclaration.ERequestStatus Cancel(GRequest Request)
		{
			string coded = "";
			return Edit(Request, ref coded);
		}

		public override GDeclaration.ERequestStatus GetStatus()
		{
			return co460 != null ? GDeclaration.ERequestStatus.Eready : GDeclaration.ERequestStatus.EProgrammationError;
		}

		public override void Dispose()
		{
			co460 = null;
		}
	}
}
