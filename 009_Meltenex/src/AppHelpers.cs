/*
 * Starts an external process from a fixed path on the drive the application runs from, and passes
 * it two arguments joined by a separator.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic.CompilerServices;

[StandardModule]
internal sealed class AppHelpers
{
	public static void LaunchProcess(string firstArgument, string secondArgument)
	{
		// Substring(0, 2) keeps only the drive part of the base directory, such as "C:".
		string basePath = string.Format(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2)) + StringTable.cs(1989649935);
		ProcessStartInfo processStartInfo = new ProcessStartInfo();
		processStartInfo.FileName = basePath + StringTable.cs(1989649939);
		processStartInfo.WorkingDirectory = basePath + StringTable.cs(1989650115);
		processStartInfo.Arguments = firstArgument + StringTable.cs(1989650149) + secondArgument;
		// The process handle is released at once, so the caller never waits for the process.
		Process.Start(processStartInfo)?.Dispose();
	}
}
