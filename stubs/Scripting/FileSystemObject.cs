// Stand-in for the Windows Script Runtime's Scripting.FileSystemObject (a COM class, which cannot
// be created on this machine): CreateObject("Scripting.FileSystemObject") finds this class by its
// ProgId. Only what the program calls, over System.IO.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace Scripting
{
	[ProgId("Scripting.FileSystemObject")]
	public class FileSystemObject
	{
		/// <summary>The folder at the path; a missing folder throws, as the script runtime does.</summary>
		public Folder GetFolder(string FolderPath)
		{
			DirectoryInfo d = new DirectoryInfo(FolderPath);
			if (!d.Exists) throw new DirectoryNotFoundException(FolderPath);
			return new Folder(d);
		}
	}

	public class Folder
	{
		private readonly DirectoryInfo dir;
		internal Folder(DirectoryInfo dir) { this.dir = dir; }

		public string Name { get { return dir.Name; } }

		/// <summary>The folders inside this one, by name.</summary>
		public List<Folder> SubFolders { get { return dir.GetDirectories().OrderBy(d => d.Name).Select(d => new Folder(d)).ToList(); } }
	}
}
