/*
 * Gathers facts about the host machine and converts colors. The Windows checks build on three
 * version getters, which read from the CurrentVersion registry key and fall back to
 * Environment.OSVersion when a value is absent. Hardware serials come from WMI queries, and two
 * helpers convert between hex strings and Color values.
 */
using System;
using System.Drawing;
using Microsoft.VisualBasic.CompilerServices;
using System.Management;
using Microsoft.Win32;

namespace SyncFolders.General
{
	public sealed class GeneralLibrary
	{
		/// <summary>
		/// Major version 5 or below, the numbering used by XP and earlier releases.
		/// </summary>
		public static bool WindowsXPOrLower()
		{
			return GetOSVersionMajor() <= 5;
		}
		
		/// <summary>
		/// Windows 11 still reports major version 10, so a build number of 20000 or above is what
		/// sets it apart.
		/// </summary>
		public static bool Windows11OrHigher()
		{
			return GetOSVersionMajor() == 10 && GetOSVersionBuild() >= 20000;
		}
		
		public static bool Windows10OrHigher()
		{
			return GetOSVersionMajor() == 10 && GetOSVersionMinor() == 0;
		}

		/// <summary>
		/// Means version 6.1 or later: for example, 6.0 fails the minor check, while 10.0 passes on
		/// the major version alone.
		/// </summary>
		public static bool Windows7OrHigher()
		{
			return GetOSVersionMajor() > 6
			       || (GetOSVersionMajor() == 6 && GetOSVersionMinor() >= 1);
		}

		public static int GetOSVersionMajor()
		{
			// GetValue hands back the -1 default when the value name is missing from the key,
			// which triggers the fallback below.
			int windowsVersionMajor = Convert.ToInt32(Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows NT\\CurrentVersion", "CurrentMajorVersionNumber", -1));
			if (windowsVersionMajor == -1) {
				windowsVersionMajor = Environment.OSVersion.Version.Major;
			}
			
			return windowsVersionMajor;
		}
		
		public static int GetOSVersionMinor()
		{
			int windowsVersionMinor = Convert.ToInt32(Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows NT\\CurrentVersion", "CurrentMinorVersionNumber", -1));
			if (windowsVersionMinor == -1) {
				windowsVersionMinor = Environment.OSVersion.Version.Minor;
			}
			
			return windowsVersionMinor;
		}
		
		public static int GetOSVersionBuild()
		{
			int windowsVersionBuild = Convert.ToInt32(Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows NT\\CurrentVersion", "CurrentBuildNumber", -1));
			if (windowsVersionBuild == -1) {
				windowsVersionBuild = Environment.OSVersion.Version.Build;
			}
			
			return windowsVersionBuild;
		}

		public static bool SystemIs64Bit()
		{
			// This is read at machine scope, and any architecture name containing 64, such as
			// AMD64, counts as 64-bit.
			string architecture = Environment.GetEnvironmentVariable("PROCESSOR_ARCHITECTURE", EnvironmentVariableTarget.Machine);
			return architecture.Contains("64");
		}

		public static Color HexToColor(string hexValue)
		{
			// Adding the '#' lets both "FF8000" and "#FF8000" parse.
			if (!hexValue.StartsWith("#")) {
				hexValue = "#" + hexValue;
			}
			
			Color color;
			try {
				color = ColorTranslator.FromHtml(hexValue);
			} catch (Exception) {
				// Unparseable input yields default(Color) instead of throwing.
				color = default(Color);
			}
			
			return color;
		}

		public static string ColorToHex(Color color)
		{
			char[] hexDigits = {'0', '1', '2', '3', '4', '5', '6', '7', '8', '9', 'A', 'B', 'C', 'D', 'E', 'F'};
			byte[] bytes = {color.R, color.G, color.B};
			char[] chars = new char[bytes.Length * 2];
			
			for (int i = 0; i < bytes.Length; i++) {
				int b = bytes[i];
				// Each byte splits into a high nibble (b >> 4) and a low nibble (b & 0xF), so
				// R=255, G=128, B=0 gives "FF8000", with no '#' and no alpha.
				chars[i * 2] = hexDigits[b >> 4];
				chars[i * 2 + 1] = hexDigits[b & 0xF];
			}
			
			return new string(chars);
		}

		public static string GetMotherBoardSerialNumber()
		{
			string serial = "";

			try {
				// Takes the SerialNumber of the first baseboard that has a non-empty one; no match
				// or any WMI exception leaves an empty string.
				using (ManagementObjectSearcher win32Motherboard = new ManagementObjectSearcher("root\\CIMV2", Convert.ToString("SELECT * FROM Win32_BaseBoard ")))
				using (ManagementObjectCollection boards = win32Motherboard.Get()) {
					foreach (ManagementObject queryObj in boards) {
						using (queryObj) {
							if (!string.IsNullOrEmpty(Conversions.ToString(queryObj["SerialNumber"]))) {
								serial = queryObj["SerialNumber"].ToString();
								break;
							}
						}
					}
				}
			} catch (Exception) {
				serial = "";
			}

			return serial;
		}

		public static string GetSerialNumberOfFirstHardDisk()
		{
			string serial = "";

			try {
				// Uses the same scheme over Win32_DiskDrive, so the result comes from the first
				// disk WMI enumerates that has a non-empty serial.
				using (ManagementObjectSearcher win32HardDisks = new ManagementObjectSearcher("root\\CIMV2", "SELECT * FROM Win32_DiskDrive "))
				using (ManagementObjectCollection disks = win32HardDisks.Get()) {
					foreach (ManagementObject queryObj in disks) {
						using (queryObj) {
							if (!string.IsNullOrEmpty(Conversions.ToString(queryObj["SerialNumber"]))) {
								serial = queryObj["SerialNumber"].ToString();
								break;
							}
						}
					}
				}
			} catch (Exception) {
				serial = "";
			}

			return serial;
		}
	}
}
