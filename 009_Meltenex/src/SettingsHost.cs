/*
 * Exposes the application settings through one static property, which returns
 * LanneDor.My.MySettings.GetDefault() each time it is read.
 */
using System.ComponentModel.Design;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

[StandardModule]
[HideModuleName]
[DebuggerNonUserCode]
internal sealed class SettingsHost
{
	/// <summary>
	/// HideModuleName lets VB callers write Settings directly, without the module name.
	/// </summary>
	[HelpKeyword("My.Settings")]
	internal static LanneDor.My.MySettings Settings
	{
		get
		{
			return LanneDor.My.MySettings.GetDefault();
		}
	}
}
