// Plain stand-in for iTunes' COM library (iTunesLib): iTunes is a host program that cannot run on
// this machine. It holds only the members the program calls. The library comes from the file named
// by MEDIA_LIBRARY (see ../Library.cs); user playlists, the playing state, position, volume, the
// current track and playlist live in memory, shared by every iTunesApp of the process as they are
// by every connection to the one running iTunes. Collections count from 1.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MediaLibraryFile;

namespace iTunesLib
{
	public enum ITPlaylistSearchField { ITPlaylistSearchFieldAll, ITPlaylistSearchFieldVisible, ITPlaylistSearchFieldArtists, ITPlaylistSearchFieldAlbums, ITPlaylistSearchFieldComposers, ITPlaylistSearchFieldSongNames }
	public enum ITPlaylistRepeatMode { ITPlaylistRepeatModeOff, ITPlaylistRepeatModeOne, ITPlaylistRepeatModeAll }
	public enum ITUserPlaylistSpecialKind { ITUserPlaylistSpecialKindNone, ITUserPlaylistSpecialKindPurchasedMusic, ITUserPlaylistSpecialKindPartyShuffle, ITUserPlaylistSpecialKindPodcasts, ITUserPlaylistSpecialKindFolder, ITUserPlaylistSpecialKindVideos, ITUserPlaylistSpecialKindMusic, ITUserPlaylistSpecialKindMovies, ITUserPlaylistSpecialKindTVShows, ITUserPlaylistSpecialKindAudiobooks, ITUserPlaylistSpecialKindPurchases }
	public enum ITPlaylistKind { ITPlaylistKindUnknown, ITPlaylistKindLibrary, ITPlaylistKindUser, ITPlaylistKindCD, ITPlaylistKindDevice, ITPlaylistKindRadioTuner }
	public enum ITPlayerState { ITPlayerStateStopped, ITPlayerStatePlaying, ITPlayerStateFastForward, ITPlayerStateRewind }
	public enum ITVideoKind { ITVideoKindNone, ITVideoKindMovie, ITVideoKindMusicVideo, ITVideoKindTVShow }
	public enum ITTrackKind { ITTrackKindUnknown, ITTrackKindFile, ITTrackKindCD, ITTrackKindURL, ITTrackKindDevice, ITTrackKindSharedLibrary }
	public enum ITArtworkFormat { ITArtworkFormatUnknown, ITArtworkFormatJPEG, ITArtworkFormatPNG, ITArtworkFormatBMP }

	public interface IITArtwork
	{
		ITArtworkFormat Format { get; }
		void SaveArtworkToFile(string filePath);
	}

	public interface IITArtworkCollection : IEnumerable
	{
		int Count { get; }
		IITArtwork this[int index] { get; }
	}

	public interface IITTrack
	{
		string Name { get; set; }
		string Artist { get; set; }
		string Album { get; set; }
		string Genre { get; set; }
		int Year { get; set; }
		int TrackNumber { get; set; }
		int Rating { get; set; }
		int Duration { get; }
		int BPM { get; set; }
		string Lyrics { get; set; }
		ITTrackKind Kind { get; }
		int TrackDatabaseID { get; }
		int PlayOrderIndex { get; }
		int Index { get; }
		IITArtworkCollection Artwork { get; }
		IITPlaylist Playlist { get; }
		void Play();
	}

	public interface IITFileOrCDTrack : IITTrack
	{
		string AlbumArtist { get; set; }
		ITVideoKind VideoKind { get; }
		bool Compilation { get; set; }
	}

	public interface IITTrackCollection : IEnumerable
	{
		int Count { get; }
		IITTrack this[int index] { get; }
		IITTrack ItemByPlayOrder(int index);
		IITTrack ItemByName(string name);
	}

	public interface IITPlaylist
	{
		string Name { get; set; }
		ITPlaylistKind Kind { get; }
		bool Shuffle { get; set; }
		ITPlaylistRepeatMode SongRepeat { get; set; }
		IITTrackCollection Tracks { get; }
		void PlayFirstTrack();
		void Delete();
		IITTrackCollection Search(string searchText, ITPlaylistSearchField searchFields);
	}

	public interface IITUserPlaylist : IITPlaylist
	{
		ITUserPlaylistSpecialKind SpecialKind { get; }
		object AddTrack(object iTrackToAdd);
	}

	public interface IITPlaylistCollection : IEnumerable
	{
		int Count { get; }
		IITPlaylist this[int index] { get; }
		IITPlaylist ItemByName(string name);
	}

	public interface IITSource
	{
		IITPlaylistCollection Playlists { get; }
	}

	public class Artwork : IITArtwork
	{
		private readonly string file;
		internal Artwork(string file) { this.file = file; }

		public ITArtworkFormat Format
		{
			get
			{
				switch (Path.GetExtension(file).ToLowerInvariant())
				{
					case ".jpg": case ".jpeg": return ITArtworkFormat.ITArtworkFormatJPEG;
					case ".png": return ITArtworkFormat.ITArtworkFormatPNG;
					case ".bmp": return ITArtworkFormat.ITArtworkFormatBMP;
					default: return ITArtworkFormat.ITArtworkFormatUnknown;
				}
			}
		}

		public void SaveArtworkToFile(string filePath) { File.Copy(file, filePath, true); }
	}

	public class ArtworkCollection : IITArtworkCollection
	{
		private readonly List<IITArtwork> items = new List<IITArtwork>();
		internal ArtworkCollection(string file) { if (file != "" && File.Exists(file)) items.Add(new Artwork(file)); }
		public int Count { get { return items.Count; } }
		public IITArtwork this[int index] { get { return items[index - 1]; } }
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>A library track as seen from one playlist.</summary>
	public class Track : IITFileOrCDTrack
	{
		internal readonly TrackData Data;
		private readonly Playlist owner;

		internal Track(TrackData data, Playlist owner) { Data = data; this.owner = owner; }

		public string Name { get { return Data.Name; } set { Data.Name = value; } }
		public string Artist { get { return Data.Artist; } set { Data.Artist = value; } }
		public string AlbumArtist { get { return Data.AlbumArtist; } set { Data.AlbumArtist = value; } }
		public string Album { get { return Data.Album; } set { Data.Album = value; } }
		public string Genre { get { return Data.Genre; } set { Data.Genre = value; } }
		public int Year { get { return Data.Year; } set { Data.Year = value; } }
		public int TrackNumber { get { return Data.TrackNumber; } set { Data.TrackNumber = value; } }
		public int Rating { get { return Data.Rating; } set { Data.Rating = Math.Max(0, Math.Min(100, value)); } }
		public int Duration { get { return Data.Duration; } }
		public int BPM { get { return Data.BPM; } set { Data.BPM = value; } }
		public string Lyrics { get { return Data.Lyrics; } set { Data.Lyrics = value; } }
		public bool Compilation { get { return Data.Compilation; } set { Data.Compilation = value; } }
		/// <summary>
		/// Every track reports the file kind in this stub, whereas iTunes reports each track's own
		/// kind, such as CD or URL.
		/// </summary>
		public ITTrackKind Kind { get { return ITTrackKind.ITTrackKindFile; } }
		public int TrackDatabaseID { get { return Data.Id; } }
		public int PlayOrderIndex { get { return owner.Items.IndexOf(Data) + 1; } }
		public int Index { get { return PlayOrderIndex; } }
		public IITArtworkCollection Artwork { get { return new ArtworkCollection(Data.Artwork); } }
		public IITPlaylist Playlist { get { return owner; } }

		public ITVideoKind VideoKind
		{
			get
			{
				switch (Data.Kind)
				{
					case "music video": return ITVideoKind.ITVideoKindMusicVideo;
					case "movie": return ITVideoKind.ITVideoKindMovie;
					case "tv show": return ITVideoKind.ITVideoKindTVShow;
					default: return ITVideoKind.ITVideoKindNone;
				}
			}
		}

		public void Play() { Player.Play(this); }
	}

	public class TrackCollection : IITTrackCollection
	{
		private readonly Playlist owner;
		private readonly List<TrackData> items;

		internal TrackCollection(Playlist owner, List<TrackData> items) { this.owner = owner; this.items = items; }

		public int Count { get { return items.Count; } }
		public IITTrack this[int index] { get { return new Track(items[index - 1], owner); } }
		/// <summary>
		/// This stub ignores the playlist's Shuffle setting and returns the same track as the
		/// indexer, while in iTunes the play order follows shuffling.
		/// </summary>
		public IITTrack ItemByPlayOrder(int index) { return this[index]; }

		public IITTrack ItemByName(string name)
		{
			TrackData d = items.FirstOrDefault(t => t.Name == name);
			return d == null ? null : new Track(d, owner);
		}

		public IEnumerator GetEnumerator() { return items.Select(t => (IITTrack)new Track(t, owner)).GetEnumerator(); }
	}

	public class Playlist : IITUserPlaylist
	{
		private readonly bool library;
		private readonly List<TrackData> items = new List<TrackData>();

		internal Playlist(string name, bool library) { Name = name; this.library = library; }

		internal List<TrackData> Items { get { return library ? LibraryFile.Tracks : items; } }

		public string Name { get; set; }
		public ITPlaylistKind Kind { get { return library ? ITPlaylistKind.ITPlaylistKindLibrary : ITPlaylistKind.ITPlaylistKindUser; } }
		/// <summary>
		/// This stub gives None for every playlist, whereas iTunes reports a special kind for its
		/// built-in playlists, such as Podcasts or Music.
		/// </summary>
		public ITUserPlaylistSpecialKind SpecialKind { get { return ITUserPlaylistSpecialKind.ITUserPlaylistSpecialKindNone; } }
		/// <summary>
		/// Shuffle and SongRepeat are only stored here and change no playback or order, unlike
		/// iTunes.
		/// </summary>
		public bool Shuffle { get; set; }
		public ITPlaylistRepeatMode SongRepeat { get; set; }
		public IITTrackCollection Tracks { get { return new TrackCollection(this, Items); } }

		public void PlayFirstTrack() { if (Items.Count > 0) Player.Play(new Track(Items[0], this)); }

		public void Delete()
		{
			if (library) throw new InvalidOperationException("The library cannot be deleted");
			Player.Playlists.Remove(this);
			if (Player.CurrentPlaylist == this) Player.Stop(true);
		}

		public object AddTrack(object iTrackToAdd)
		{
			if (library) throw new InvalidOperationException("Tracks are added to the library through its file");
			TrackData d = ((Track)iTrackToAdd).Data;
			items.Add(d);
			return new Track(d, this);
		}

		/// <summary>Tracks whose searched fields hold the text (any case), or null when none do.</summary>
		public IITTrackCollection Search(string searchText, ITPlaylistSearchField searchFields)
		{
			string s = (searchText ?? "").ToLowerInvariant();
			Func<string, bool> has = v => (v ?? "").ToLowerInvariant().Contains(s);
			// In this stub, the Composers field falls through to the last branch and matches name,
			// artist, album or genre, whereas iTunes searches the composer field.
			List<TrackData> found = Items.Where(t =>
				searchFields == ITPlaylistSearchField.ITPlaylistSearchFieldArtists ? has(t.Artist) :
				searchFields == ITPlaylistSearchField.ITPlaylistSearchFieldAlbums ? has(t.Album) :
				searchFields == ITPlaylistSearchField.ITPlaylistSearchFieldSongNames ? has(t.Name) :
				has(t.Name) || has(t.Artist) || has(t.Album) || has(t.Genre)).ToList();
			return found.Count == 0 ? null : new TrackCollection(this, found);
		}
	}

	public class PlaylistCollection : IITPlaylistCollection
	{
		public int Count { get { return Player.Playlists.Count; } }
		public IITPlaylist this[int index] { get { return Player.Playlists[index - 1]; } }
		public IITPlaylist ItemByName(string name) { return Player.Playlists.FirstOrDefault(p => p.Name == name); }
		public IEnumerator GetEnumerator() { return Player.Playlists.ToList().GetEnumerator(); }
	}

	public class Source : IITSource
	{
		public IITPlaylistCollection Playlists { get { return new PlaylistCollection(); } }
	}

	/// <summary>What the one running iTunes holds.</summary>
	internal static class Player
	{
		public static readonly Playlist Library = new Playlist("Library", true);
		public static readonly List<Playlist> Playlists = new List<Playlist> { Library };
		public static Track CurrentTrack;
		public static Playlist CurrentPlaylist;
		public static ITPlayerState State = ITPlayerState.ITPlayerStateStopped;
		public static int Position, Volume = 100;

		/// <summary>
		/// Nothing in this stub moves Position forward or ends the track, so the state stays
		/// Playing at the same position, while in iTunes the position grows as the track plays.
		/// </summary>
		public static void Play(Track t)
		{
			CurrentTrack = t;
			CurrentPlaylist = (Playlist)t.Playlist;
			Position = 0;
			State = ITPlayerState.ITPlayerStatePlaying;
		}

		public static void Stop(bool forget)
		{
			State = ITPlayerState.ITPlayerStateStopped;
			Position = 0;
			if (forget) { CurrentTrack = null; CurrentPlaylist = null; }
		}
	}

	public class iTunesApp
	{
		public IITPlaylist LibraryPlaylist { get { return Player.Library; } }
		public IITSource LibrarySource { get { return new Source(); } }
		public IITTrack CurrentTrack { get { return Player.CurrentTrack; } }
		public IITPlaylist CurrentPlaylist { get { return Player.CurrentPlaylist; } }
		public ITPlayerState PlayerState { get { return Player.State; } }
		public int SoundVolume { get { return Player.Volume; } set { Player.Volume = Math.Max(0, Math.Min(100, value)); } }

		public int PlayerPosition
		{
			get { return Player.Position; }
			set { Player.Position = Player.CurrentTrack == null ? 0 : Math.Max(0, Math.Min(Player.CurrentTrack.Duration, value)); }
		}

		/// <summary>Plays the current track, or the library's first when there is none.</summary>
		public void Play()
		{
			if (Player.CurrentTrack != null) Player.State = ITPlayerState.ITPlayerStatePlaying;
			else Player.Library.PlayFirstTrack();
		}

		/// <summary>iTunes has no paused state: pausing stops and keeps the position.</summary>
		public void Pause() { Player.State = ITPlayerState.ITPlayerStateStopped; }
		public void Stop() { Player.Stop(false); }
		/// <summary>
		/// Quit only stops playback here, whereas iTunes exits the application.
		/// </summary>
		public void Quit() { Player.Stop(false); }

		public IITPlaylist CreatePlaylist(string playlistName)
		{
			Playlist p = new Playlist(playlistName, false);
			Player.Playlists.Add(p);
			return p;
		}
	}
}
