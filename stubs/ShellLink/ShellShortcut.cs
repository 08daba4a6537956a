// Stand-in for the ShellLink library's ShellShortcut, which writes Windows .lnk shortcuts through
// the shell and cannot be had on this machine. Save writes the shortcut's properties to the file
// named, as plain text, one "Name=value" a line.
using System.Diagnostics;
using System.IO;

namespace ShellLink
{
	public class ShellShortcut
	{
		private readonly string file;

		public ShellShortcut(string linkPath) { file = linkPath; }

		public string Path { get; set; }
		public string Arguments { get; set; }
		public string WorkingDirectory { get; set; }
		public string IconPath { get; set; }
		public int IconIndex { get; set; }
		public ProcessWindowStyle WindowStyle { get; set; }

		public void Save()
		{
			// The program names Windows paths; here their backslashes separate folders too.
			string path = file.Replace('\\', System.IO.Path.DirectorySeparatorChar);
			string dir = System.IO.Path.GetDirectoryName(path);
			if (!string.IsNullOrEmpty(dir)) Directory.CreateDirectory(dir);
			File.WriteAllLines(path, new string[] {
				"Path=" + Path, "Arguments=" + Arguments, "WorkingDirectory=" + WorkingDirectory,
				"IconPath=" + IconPath, "IconIndex=" + IconIndex, "WindowStyle=" + WindowStyle });
		}
	}
}
