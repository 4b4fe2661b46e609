// The uninstaller, started as the README starts it (the MsiExec stand-in on PATH), starts
// MsiExec with the product's code, closes its form and ends by itself.
using System;
using System.Diagnostics;
using System.IO;

static class UninstallTests
{
	static int Main()
	{
		var start = new ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Uninstall.exe"));
		start.UseShellExecute = false;
		start.RedirectStandardOutput = true;
		Process run = Process.Start(start);
		string output = run.StandardOutput.ReadToEnd();
		bool ended = run.WaitForExit(20000) && run.ExitCode == 0;
		bool passed = ended && output.Contains("MsiExec.exe /x{181DFB36-62FC-459E-87C3-9F0A5D6A7AB1}");
		Console.WriteLine(passed ? "PASS UninstallRunsMsiExecAndEnds" : "FAIL UninstallRunsMsiExecAndEnds: ended " + ended + ", printed: " + output);
		Console.WriteLine(passed ? "1 passed, 0 failed" : "0 passed, 1 failed");
		return passed ? 0 : 1;
	}
}
