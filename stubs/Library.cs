// Shared by the iTunes and Windows Media Player stand-ins (compiled into each): reads the media
// library they stand in for from the tab-separated text file named by the environment variable
// MEDIA_LIBRARY, one track a line (lines starting with # are skipped):
// name, artist, album artist, album, genre, year, track number, rating (0-100), duration (seconds),
// kind (music, music video, movie or tv show), compilation (true/false), BPM, lyrics, artwork file.
// Lines added to the file later are appended at the next read; tracks already read keep their
// place and any change made to them in memory.
using System;
using System.Collections.Generic;
using System.IO;

namespace MediaLibraryFile
{
	internal class TrackData
	{
		public int Id;
		public string Name = "", Artist = "", AlbumArtist = "", Album = "", Genre = "", Kind = "music", Lyrics = "", Artwork = "";
		public int Year, TrackNumber, Rating, Duration, BPM;
		public bool Compilation;
	}

	internal static class LibraryFile
	{
		private static readonly List<TrackData> tracks = new List<TrackData>();
		private static string path;
		private static DateTime stamp;

		/// <summary>The tracks of the file, read again when the file or its name has changed.</summary>
		public static List<TrackData> Tracks
		{
			get
			{
				lock (tracks)
				{
					string p = Environment.GetEnvironmentVariable("MEDIA_LIBRARY") ?? "";
					DateTime t = File.Exists(p) ? File.GetLastWriteTimeUtc(p) : DateTime.MinValue;
					if (p != path) { tracks.Clear(); path = p; stamp = DateTime.MinValue; }
					if (t != stamp)
					{
						stamp = t;
						int n = 0;
						foreach (string line in File.Exists(p) ? File.ReadAllLines(p) : new string[0])
						{
							if (line.Trim().Length == 0 || line.StartsWith("#")) continue;
							if (++n > tracks.Count) tracks.Add(Parse(line, n));
						}
					}
					return tracks;
				}
			}
		}

		private static TrackData Parse(string line, int id)
		{
			string[] f = line.Split('\t');
			Func<int, string> s = i => i < f.Length ? f[i].Trim() : "";
			Func<int, int> n = i => { int v; int.TryParse(s(i), out v); return v; };
			TrackData d = new TrackData { Id = id, Name = s(0), Artist = s(1), AlbumArtist = s(2), Album = s(3), Genre = s(4),
				Year = n(5), TrackNumber = n(6), Rating = n(7), Duration = n(8), Kind = s(9).ToLowerInvariant(),
				Compilation = s(10).ToLowerInvariant() == "true", BPM = n(11), Lyrics = s(12).Replace("\\n", "\n"), Artwork = s(13) };
			if (d.Kind == "") d.Kind = "music";
			if (d.Artwork != "" && !Path.IsPathRooted(d.Artwork))
				d.Artwork = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(path)), d.Artwork);
			return d;
		}
	}
}
