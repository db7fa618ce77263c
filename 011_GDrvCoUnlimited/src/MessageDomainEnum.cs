/*
 * Enumerates message domains numbered from 1, so PaperSource is 2 and TestPattern is 3.
 */
namespace GDrvCoUnlimited
{
	using GUI;
	using GSDKeyD;
	using TorvoZo.Oss.Devices;
	using Co460 = TorvoZo.Oss.Devices.Co460;

	internal enum MessageDomainEnum
	{
		frmConfigureTest = 1,
		PaperSource,
		TestPattern,
	}
}
