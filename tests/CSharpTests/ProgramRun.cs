using System;
using System.Diagnostics;
using System.IO;

namespace CSharpTests
{
	// Runs a built program of this solution under Mono, the way the README starts it.
	public static class ProgramRun
	{
		public static string Output(string exe)
		{
			var info = new ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe))
			{
				UseShellExecute = false,
				RedirectStandardInput = true,
				RedirectStandardOutput = true
			};
			using (var process = Process.Start(info))
			{
				process.StandardInput.Close();
				string output = process.StandardOutput.ReadToEnd();
				process.WaitForExit();
				return output;
			}
		}
	}
}
