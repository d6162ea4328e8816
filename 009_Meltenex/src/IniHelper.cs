/*
 * Reads and writes INI values through the Windows profile functions declared in IniNative, and
 * swaps characters between the lower and upper halves of the 0–255 code range.
 */
using System;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

public sealed class IniHelper
{
	public static string ReadIniValue(string fileName, string section, string key, string defaultValue)
	{
		// A value longer than the 500-character buffer comes back truncated to fit it.
		StringBuilder buffer = new StringBuilder(500);
		IniNative.GetPrivateProfileString(section, key, string.Empty, buffer, buffer.Capacity, fileName);
		string text = buffer.ToString();
		// An empty default is passed to the native call, so a missing key and an empty stored
		// value both return defaultValue.
		if (Strings.Len(text) == 0)
		{
			text = defaultValue;
		}
		return text;
	}

	/// <summary>
	/// Returns false when the native write reports failure.
	/// </summary>
	public static bool WriteIniValue(string fileName, string section, string key, string value)
	{
		// Any exception is swallowed and reported as false, the same as a failed native write.
		try
		{
			return IniNative.WritePrivateProfileString(section, key, value, fileName);
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			ProjectData.ClearProjectError();
			return false;
		}
	}

	public static string FlipHighBit(string text)
	{
		string code = string.Empty;
		int length = Strings.Len(text);
		for (int position = 1; position <= length; position++)
		{
			// Example: 'A' (65) becomes character 193 and 193 becomes 65, so running the method
			// twice restores the text.
			if (Strings.Asc(Strings.Mid(text, position, 1)) < 128)
			{
				code = Conversions.ToString(Strings.Asc(Strings.Mid(text, position, 1)) + 128);
			}
			else if (Strings.Asc(Strings.Mid(text, position, 1)) > 128)
			{
				code = Conversions.ToString(Strings.Asc(Strings.Mid(text, position, 1)) - 128);
			}
			StringType.MidStmtStr(ref text, position, 1, Conversions.ToString(Strings.Chr(Conversions.ToInteger(code))));
		}
		return text;
	}
}
