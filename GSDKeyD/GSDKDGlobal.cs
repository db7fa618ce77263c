namespace GSDKeyD
{
	/// <summary>
	/// The GSDKeyD library's global object: every caller reaches its GGSDKeyD through GSDKDGlobal.GSDKD,
	/// one instance per process.
	/// </summary>
	public class GSDKDGlobal
	{
		private static readonly GGSDKeyD _gsdkd = new GGSDKeyD();

		public GGSDKeyD GSDKD
		{
			get { return _gsdkd; }
		}
	}

	/// <summary>The GSDKeyD library's root object; its callers use no member of it yet.</summary>
	public class GGSDKeyD
	{
	}
}
