/*
 * Lists present device interfaces of one interface class through SetupAPI and keeps those whose
 * device path carries the requested vendor and product id, wrapping each one as a read-only
 * USBDevInfo. FindUSBDevices opens a device information set and walks its interfaces by index
 * until enumeration fails. It reads each path through GetDevicePath's two-call pattern and
 * releases the set in a finally block. FindUSBDevice narrows that list to one device by comparing
 * the third '#'-separated segment of the path. Two static methods supply interface class GUIDs,
 * and one of them picks its GUID by OS version.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
namespace GBasicCS
    {
        public class USBDevInfo
        {
            /// <summary>
            /// Flags for SetupDiGetClassDevs. FindUSBDevices combines PRESENT and DEVICEINTERFACE
            /// so the set holds only attached devices, grouped by the interface class GUID it
            /// passes.
            /// </summary>
            protected const Int32 DIGCF_PRESENT = 0x2;
            protected const Int32 DIGCF_ALLCLASSES = 0x4;
            protected const Int32 DIGCF_DEVICEINTERFACE = 0x10;
            [DllImport("setupapi.dll", SetLastError = true)]
            protected static extern IntPtr SetupDiGetClassDevs(ref Guid gClass, [MarshalAs(UnmanagedType.LPStr)] String strEnumerator, IntPtr hParent, UInt32 nFlags);
            [DllImport("setupapi.dll", SetLastError = true)]
            protected static extern Int32 SetupDiDestroyDeviceInfoList(IntPtr lpInfoSet);
            [DllImport("setupapi.dll", SetLastError = true)]
            protected static extern bool SetupDiEnumDeviceInterfaces(IntPtr lpDeviceInfoSet, UInt32 nDeviceInfoData, ref Guid gClass, UInt32 nIndex, ref DeviceInterfaceData oInterfaceData);
            /// <summary>
            /// The overload that takes IntPtr serves the size query, where a zero buffer is passed.
            /// The overload taking a ref struct then receives the path.
            /// </summary>
            [DllImport("setupapi.dll", SetLastError = true)]
            protected static extern Boolean SetupDiGetDeviceInterfaceDetail(IntPtr lpDeviceInfoSet, ref DeviceInterfaceData oInterfaceData, IntPtr lpDeviceInterfaceDetailData, UInt32 nDeviceInterfaceDetailDataSize, ref UInt32 nRequiredSize, IntPtr lpDeviceInfoData);
            [DllImport("setupapi.dll", SetLastError = true)]
            protected static extern Boolean SetupDiGetDeviceInterfaceDetail(IntPtr lpDeviceInfoSet, ref DeviceInterfaceData oInterfaceData, ref DeviceInterfaceDetailData oDetailData, UInt32 nDeviceInterfaceDetailDataSize, ref UInt32 nRequiredSize, IntPtr lpDeviceInfoData);
            /// <summary>
            /// Size must be set to Marshal.SizeOf of this struct before it is handed to
            /// SetupDiEnumDeviceInterfaces, as FindUSBDevices does.
            /// </summary>
            [StructLayout(LayoutKind.Sequential, Pack = 1)]
            protected struct DeviceInterfaceData
            {
                public Int32 Size;
                public Guid InterfaceClassGuid;
                public Int32 Flags;
                public IntPtr Reserved;
            }
            [StructLayout(LayoutKind.Sequential, Pack = 1)]
            public struct DeviceInterfaceDetailData
            {
                public Int32 Size;
                /// <summary>
                /// The path is marshaled inline as a fixed buffer of 256 characters, so the managed
                /// string comes back already cut at its terminator.
                /// </summary>
                [MarshalAs(UnmanagedType.ByValTStr, SizeConst=256)]
                public String DevicePath;
            }
            /// <summary>
            /// Picks between two fixed GUIDs by OS version. Any version from 6.1 up, such as 6.1 or
            /// 10.0, gets the first one, while 6.0 and all lower versions get the second.
            /// </summary>
            public static Guid GetTorvoZoDriverGuid()
            {
                if (Environment.OSVersion.Version.Major > 6 || (Environment.OSVersion.Version.Major == 6 && Environment.OSVersion.Version.Minor > 0))
                    return new Guid("51b65163-290c-4bcd-bff9-08e93ca99adb");
                return new Guid("cb77e7c6-025a-41f0-9782-32b28fb20e35");
            }

            public static Guid GetUSBPrintDriverGuid()
            {
                // Builds a fixed GUID from its numeric fields, so it is created on each call with
                // no parsing.
                return new Guid(0x28d78fad, 0x5a12, 0x11D1, 0xAE, 0x5B, 0x0, 0x0, 0xF8, 0x3, 0xA8, 0xC2);
            }

            private UInt16 _vendorId;
            private UInt16 _productId;
            private Guid _driverGuid;
            private String _deviceId;
            private String _devicePath;
            public Guid DriverGuid { get { return _driverGuid; } }
            public UInt16 VendorId { get { return _vendorId; } }
            public UInt16 ProductId { get { return _productId; } }
            public String DeviceId { get { return _deviceId; } }
            public String DevicePath { get { return _devicePath; } }
            /// <summary>
            /// Returns the first device whose DeviceId equals deviceId, ignoring case, or null when
            /// none matches. Each call enumerates all devices afresh.
            /// </summary>
            public static USBDevInfo FindUSBDevice(Guid driverGuid, UInt16 vendorId, UInt16 productId, String deviceId)
            {
                USBDevInfo[] devices = FindUSBDevices(driverGuid, vendorId, productId);
                foreach (USBDevInfo device in devices)
                    if (String.Compare(device.DeviceId, deviceId, true) == 0)
                        return device;
                return null;
            }
            public static USBDevInfo[] FindUSBDevices(Guid driverGuid, UInt16 vendorId, UInt16 productId)
            {
                // Vendor 0x0483 and product 0x5740, for example, give "vid_0483&pid_5740". The
                // IndexOf test below is case-sensitive, so a path is kept only if it contains this
                // text in lowercase.
                String strVIDPID = String.Format("vid_{0:x4}&pid_{1:x4}", vendorId, productId);
                List<USBDevInfo> devices = new List<USBDevInfo>();

                // The returned set handle must be released. The finally block below does this on
                // every path out of the loop.
                IntPtr hInfoSet = SetupDiGetClassDevs(ref driverGuid, null, IntPtr.Zero, DIGCF_PRESENT | DIGCF_DEVICEINTERFACE);
                try
                {
                    DeviceInterfaceData oInterface = new DeviceInterfaceData();
                    oInterface.Size = Marshal.SizeOf(oInterface);
                    // The member index goes up by one per pass. The loop stops at the first index
                    // for which the call returns false, which includes the end of the list.
                    for (Int32 i = 0; SetupDiEnumDeviceInterfaces(hInfoSet, 0, ref driverGuid, (UInt32)i, ref oInterface); i++)
                    {
                        String strDevicePath = GetDevicePath(hInfoSet, ref oInterface);

                        if (strDevicePath.IndexOf(strVIDPID) >= 0)
                        {
                            string[] words = strDevicePath.Split('#');
                            if (words.Length == 4)
                                devices.Add(new USBDevInfo(driverGuid, vendorId, productId, words[2], strDevicePath));
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    SetupDiDestroyDeviceInfoList(hInfoSet);
                }

                return devices.ToArray();
            }
            /// <summary>
            /// Stores the values as given. The public properties expose them read-only, so an
            /// instance never changes after construction.
            /// </summary>
            public USBDevInfo(Guid driverGuid, UInt16 vendorID, UInt16 productID, String deviceId, String devicePath)
            {
                _driverGuid = driverGuid;
                _vendorId = vendorID;
                _productId = productID;
                _deviceId = deviceId;
                _devicePath = devicePath;
            }

            /// <summary>
            /// The first call passes no buffer and only reports the needed size in nRequiredSize.
            /// The detail is fetched only when that call returns false, and the same size is then
            /// passed as the buffer length.
            /// </summary>
            private static String GetDevicePath(IntPtr hInfoSet, ref DeviceInterfaceData oInterface)
            {
                UInt32 nRequiredSize = 0;
                if (!SetupDiGetDeviceInterfaceDetail(hInfoSet, ref oInterface, IntPtr.Zero, 0, ref nRequiredSize, IntPtr.Zero))
                {
                    DeviceInterfaceDetailData oDetail = new DeviceInterfaceDetailData();
                    // Size describes the fixed header (a 4-byte count plus one ANSI character,
                    // padded to 8 in a 64-bit process), not the length of the whole buffer.
                    oDetail.Size = IntPtr.Size == 8 ? 8 : 5;
                    if (SetupDiGetDeviceInterfaceDetail(hInfoSet, ref oInterface, ref oDetail, nRequiredSize, ref nRequiredSize, IntPtr.Zero))
                        return oDetail.DevicePath;
                }
                // Null is returned when the size query succeeds or when the second call fails.
                return null;
            }
        }
    }
