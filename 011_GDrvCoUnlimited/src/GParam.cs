/*
 * Holds this driver's boolean options, mainly which paper sources are recycled automatically, and
 * stores them as keys in the "Param" section of a GConfig. The parameterless constructor takes
 * built-in defaults, and the GConfig constructor reads each key instead. IsAutoRecycle maps a
 * paper source to the flag that governs it.
 */
namespace GDrvCoUnlimited
{
	using GDevice;
	using GBasic;
	using GDeclaration = GDevice.GDeclaration;

	/// <summary>
	/// Summary description for GParam.
	/// </summary>

	class GParam
	{
		/// <summary>
		/// Filter string in the form file dialogs use, limiting the listing to .cfg files.
		/// </summary>
		public const string SAVE_LOAD_FILTER    ="(*.cfg)|*.cfg";

		// Recycle properties
		public bool RecycleUp;
		public bool RecycleFront; // Front stacker
		public bool RecycleStack1;
		public bool RecycleStack2;
		public bool RecycleStack3;
		public bool DeleteExpiredLevels;
		public bool ReadInfraredBarCode;
		public bool HiSpeedEject;
		//
		// Ctor
		//
		public GParam()
		{
			LoadDefaultValues();
		}

		public GParam(GConfig cfg)
		{
			Load(cfg);
		}

		//
		// Save and load
		//

		public bool Save(GConfig cfg)
		{
			// The version marker is written before the values, into the same configuration.
			cfg.WriteCurrentVersion();
			cfg.WriteBoolean("Param", "RecycleUp", ref RecycleUp);
			cfg.WriteBoolean("Param", "RecycleFront", ref RecycleFront);
			cfg.WriteBoolean("Param", "RecycleStack1", ref RecycleStack1);
			cfg.WriteBoolean("Param", "RecycleStack2", ref RecycleStack2);
			cfg.WriteBoolean("Param", "RecycleStack3", ref RecycleStack3);
			cfg.WriteBoolean("Param", "DeleteExpiredLevels", ref DeleteExpiredLevels);
			cfg.WriteBoolean("Param", "ReadInfraredBarCode", ref ReadInfraredBarCode);
			cfg.WriteBoolean("Param", "HiSpeedEject", ref HiSpeedEject);

			// Returns true in every case; the result does not depend on the writes.
			return true;
		}

		private void Load(GConfig cfg)
		{   
			// Any key missing from the configuration reads as false. This includes
			// DeleteExpiredLevels, which LoadDefaultValues sets to true, so a fresh GParam and one
			// loaded from an empty configuration differ in that flag.
			cfg.ReadBoolean("Param", "RecycleUp", false, ref RecycleUp);
			cfg.ReadBoolean("Param", "RecycleFront", false, ref RecycleFront);
			cfg.ReadBoolean("Param", "RecycleStack1", false, ref RecycleStack1);	
			cfg.ReadBoolean("Param", "RecycleStack2", false, ref RecycleStack2);
			cfg.ReadBoolean("Param", "RecycleStack3", false, ref RecycleStack3);
			cfg.ReadBoolean("Param", "DeleteExpiredLevels", false, ref DeleteExpiredLevels);
			cfg.ReadBoolean("Param", "ReadInfraredBarCode", false, ref ReadInfraredBarCode);
			cfg.ReadBoolean("Param", "HiSpeedEject", false, ref HiSpeedEject);
		}

		private void LoadDefaultValues()
		{
			RecycleUp = false;
			RecycleFront = false;
			RecycleStack1 = false;	
			RecycleStack2 = false;
			RecycleStack3 = false;
			DeleteExpiredLevels = true;
			ReadInfraredBarCode = false;
			HiSpeedEject  = false;
		}

		/// <summary>
		/// BAG, SAFEBUFFER, STACKERREJECT and CO_STACKERALLBACK all share RecycleStack1. Any source
		/// not listed, such as the leporello sources, returns false.
		/// </summary>
		public bool IsAutoRecycle(GDeclaration.EPaperSource paperSource)
		{
			switch (paperSource)
			{
				case GDeclaration.EPaperSource.BAG:
				case GDeclaration.EPaperSource.SAFEBUFFER:
				case GDeclaration.EPaperSource.STACKERREJECT:
				case GDeclaration.EPaperSource.CO_STACKERALLBACK:
					return RecycleStack1;
				case GDeclaration.EPaperSource.STACKERREJECT1:
					return RecycleStack2;
				case GDeclaration.EPaperSource.STACKERREJECT2:
					return RecycleStack3;
				case GDeclaration.EPaperSource.FRONT:
					return RecycleFront;
				case GDeclaration.EPaperSource.STANDARD:
					return RecycleUp;
				default:
					return false;
			}
		}
	}
}
