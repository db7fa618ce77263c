/*
 * Static holder that gives the rest of the namespace one shared instance each of the basic,
 * device, UI, control and key libraries, plus a message object and a trace channel tagged with
 * this driver's trace source. The two Trace overloads pass straight through to that channel.
 */
namespace GDrvCoUnlimited
{
	using GBasicCS;
	using GDevice;
	using GUI;
	using GSDControl;
	using GSDKeyD;

	/// <summary>
	/// Zusammenfassung für GGlobal.
	/// </summary>
	internal static class GGlobal
	{
		public static void Trace(TraceLevel level, string format, params object[] args)
		{
			_trace.Print(level, format, args);
		}

		public static void Trace(TraceLevel level, string msg)
		{
			_trace.Print(level, msg);
		}

		private static GBasic.GBGlobal _GBasic_inst = new GBasic.GBGlobal();
		public static GBasic.GGBasic GB = GBasic.GBGlobal.GB;

		private static GDevGlobal _GDevice_inst = new GDevGlobal();
		/// <summary>
		/// Static field initializers run in textual order, so each wrapper instance must stay
		/// declared above the public field that reads from it; if the order were swapped, the read
		/// would hit a null wrapper.
		/// </summary>
		public static GGDevice GDev = _GDevice_inst.GDev;

		private static GUIGlobal _GUI_inst = new GUIGlobal();
		public static GGUI GU = _GUI_inst.GU;

		private static GSDGlobal _GSDControl_inst = new GSDGlobal();
		public static GGSDControl GGSDC = _GSDControl_inst.GGSDC;
		public static GGSDHS2 GGSDHS2 = _GSDControl_inst.GGSDHS2;
		private static GSDKDGlobal _GSDKeyD_inst = new GSDKDGlobal();
		public static GGSDKeyD GSDKD = _GSDKeyD_inst.GSDKD;

		public static GBasic.GMMessage MMessage = new GBasic.GMMessage();

		private static GTrace _trace = new GTrace(TraceSourceEnum.GDrvCoUnlimited);
	}
}
