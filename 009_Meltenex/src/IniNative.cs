/*
 * Declares the kernel32 profile-string functions that IniHelper calls; SetLastError lets a failure
 * code be read with Marshal.GetLastWin32Error after a call.
 */
using System.Runtime.InteropServices;
using System.Text;

internal sealed class IniNative
{
	/// <summary>
	/// size is the capacity of returnedValue, and the return value is the number of characters
	/// copied.
	/// </summary>
	[DllImport("kernel32.dll", EntryPoint = "GetPrivateProfileString", SetLastError = true)]
	public static extern int GetPrivateProfileString(string section, string key, string defaultValue, StringBuilder returnedValue, int size, string fileName);

	[DllImport("kernel32.dll", EntryPoint = "WritePrivateProfileString", SetLastError = true)]
	public static extern bool WritePrivateProfileString(string section, string key, string value, string fileName);
}
