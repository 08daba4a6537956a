// Plain stand-in for Windows Media Player's COM library (WMPLib): the player is a host program that
// cannot run on this machine. It holds only the members the program calls. The media collection
// comes from the file named by MEDIA_LIBRARY (see ../Library.cs): music is "audio", the video kinds
// are "video" with their media class; user playlists, the playing state, position, volume and the
// shuffle and loop modes live in memory, shared by every player object of the process. Playlist
// items count from 0.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MediaLibraryFile;

namespace WMPLib
{
	/// <summary>
	/// Imitates the Windows Media Player object model over the library file's tracks. Media wraps
	/// either a track or a user Playlist. For a track, getItemInfo builds attribute strings from
	/// its fields, and setItemInfo writes a few of them back. MediaCollection lists every track
	/// followed by every user playlist and filters them by an attribute compared without case. The
	/// player object makes new Controls and Settings on each access, and all of them read and write
	/// the static Player fields. Setting currentPlaylist replaces each user-playlist item by that
	/// playlist's items, and next and previous wrap within the current list.
	/// </summary>
	public enum WMPPlayState { wmppsUndefined, wmppsStopped, wmppsPaused, wmppsPlaying, wmppsScanForward, wmppsScanReverse, wmppsBuffering, wmppsWaiting, wmppsMediaEnded, wmppsTransitioning, wmppsReady, wmppsReconnecting }

	public interface IWMPMedia
	{
		string name { get; set; }
		double duration { get; }
		string sourceURL { get; }
		string getItemInfo(string bstrItemName);
		void setItemInfo(string bstrItemName, string bstrVal);
	}

	public interface IWMPPlaylist
	{
		int count { get; }
		string name { get; set; }
		IWMPMedia this[int lIndex] { get; }
		void appendItem(IWMPMedia pIWMPMedia);
		void insertItem(int lIndex, IWMPMedia pIWMPMedia);
		void clear();
	}

	public interface IWMPPlaylistArray
	{
		int count { get; }
		IWMPPlaylist Item(int lIndex);
	}

	public interface IWMPControls
	{
		double currentPosition { get; set; }
		IWMPMedia currentItem { get; set; }
		void play();
		void pause();
		void stop();
		void next();
		void previous();
		void playItem(IWMPMedia pIWMPMedia);
	}

	public interface IWMPSettings
	{
		int volume { get; set; }
		bool getMode(string bstrMode);
		void setMode(string bstrMode, bool varfMode);
	}

	public interface IWMPMediaCollection
	{
		IWMPPlaylist getAll();
		IWMPPlaylist getByName(string bstrName);
		IWMPPlaylist getByAlbum(string bstrAlbum);
		IWMPPlaylist getByAttribute(string bstrAttribute, string bstrValue);
	}

	public interface IWMPPlaylistCollection
	{
		IWMPPlaylist newPlaylist(string bstrName);
		IWMPPlaylistArray getAll();
		IWMPPlaylistArray getByName(string bstrName);
		void remove(IWMPPlaylist pItem);
	}

	public interface WindowsMediaPlayer
	{
		IWMPControls controls { get; }
		IWMPSettings settings { get; }
		IWMPMediaCollection mediaCollection { get; }
		IWMPPlaylistCollection playlistCollection { get; }
		IWMPMedia currentMedia { get; set; }
		IWMPPlaylist currentPlaylist { get; set; }
		WMPPlayState playState { get; }
		bool enabled { get; set; }
		void close();
	}

	/// <summary>A track of the library, or a user playlist as the media collection lists it.</summary>
	public class Media : IWMPMedia
	{
		internal const string PlaylistPrimary = "{1F4F1464-C965-4CF5-95CB-A1337A2AC9F8}", PlaylistSecondary = "{D0E20D5C-CAD6-4F66-9FA1-6018830F1DCC}";
		internal readonly TrackData Data;
		internal readonly Playlist List;

		internal Media(TrackData data) { Data = data; }
		internal Media(Playlist list) { List = list; }

		public string name { get { return List != null ? List.name : Data.Name; } set { if (List != null) List.name = value; else Data.Name = value; } }
		public double duration { get { return List != null ? 0 : Data.Duration; } }
		public string sourceURL { get { return Data == null || Data.Artwork == "" ? "" : Path.Combine(Path.GetDirectoryName(Data.Artwork), Data.Name); } }

		public string getItemInfo(string bstrItemName)
		{
			if (List != null)
			{
				switch (bstrItemName)
				{
					case "MediaType": return "playlist";
					case "Title": case "Name": return List.name;
					case "WM/MediaClassPrimaryID": return PlaylistPrimary;
					case "WM/MediaClassSecondaryID": return PlaylistSecondary;
					default: return "";
				}
			}
			TrackData d = Data;
			switch (bstrItemName)
			{
				case "MediaType": return d.Kind == "music" ? "audio" : "video";
				case "TrackingID": return "{" + d.Id.ToString("D8") + "-0000-0000-0000-000000000000}";
				case "Title": case "Name": return d.Name;
				case "Artist": case "Author": return d.Artist;
				case "Album": return d.Album;
				case "Genre": return d.Genre;
				case "UserRating": return Math.Min(99, d.Rating).ToString();
				case "WM/AlbumArtist": return d.AlbumArtist;
				case "WM/TrackNumber": return d.TrackNumber.ToString();
				case "WM/Year": return d.Year.ToString();
				case "WM/Lyrics": return d.Lyrics;
				case "WM/PartOfSet": return "";
				case "sourceURL": return sourceURL;
				case "WM/MediaClassPrimaryID": return d.Kind == "music" ? "{D1607DBC-E323-4BE2-86A1-48A42A28441E}" : "{DB9830BD-3AB3-4FAB-8A37-1A995F7FF74B}";
				case "WM/MediaClassSecondaryID":
					return d.Kind == "music video" ? "{E3E689E2-BA8C-4330-96DF-A0EEEFFA6876}" : d.Kind == "movie" ? "{A9B87FC9-BD47-4BF0-AC4F-655B89F7D868}" : d.Kind == "tv show" ? "{BA7F258A-62F7-47A9-B21F-4651C42A000E}" : "";
				default: return "";
			}
		}

		public void setItemInfo(string bstrItemName, string bstrVal)
		{
			if (Data == null) return;
			int n;
			int.TryParse(bstrVal, out n);
			switch (bstrItemName)
			{
				case "Artist": case "Author": Data.Artist = bstrVal; break;
				case "Album": Data.Album = bstrVal; break;
				case "Genre": Data.Genre = bstrVal; break;
				case "UserRating": Data.Rating = n; break;
				case "WM/TrackNumber": Data.TrackNumber = n; break;
				case "WM/Year": Data.Year = n; break;
			}
		}

		public override bool Equals(object obj)
		{
			Media m = obj as Media;
			return m != null && m.Data == Data && m.List == List;
		}

		public override int GetHashCode() { return Data != null ? Data.GetHashCode() : List.GetHashCode(); }
	}

	public class Playlist : IWMPPlaylist
	{
		internal readonly List<IWMPMedia> Items;

		internal Playlist(string name, IEnumerable<IWMPMedia> items) { this.name = name; Items = items.ToList(); }

		/// <summary>The player's current playlist before one is set.</summary>
		internal static Playlist Empty() { return new Playlist("", new IWMPMedia[0]); }

		public int count { get { return Items.Count; } }
		public string name { get; set; }
		public IWMPMedia this[int lIndex] { get { return Items[lIndex]; } }
		public void appendItem(IWMPMedia pIWMPMedia)
		{
			// As the player does, a missing media is refused.
			if (pIWMPMedia == null) throw new ArgumentNullException("pIWMPMedia");
			Items.Add(pIWMPMedia);
		}
		public void insertItem(int lIndex, IWMPMedia pIWMPMedia) { Items.Insert(lIndex, pIWMPMedia); }
		public void clear() { Items.Clear(); }
	}

	public class PlaylistArray : IWMPPlaylistArray
	{
		private readonly List<Playlist> items;
		internal PlaylistArray(IEnumerable<Playlist> items) { this.items = items.ToList(); }
		public int count { get { return items.Count; } }
		public IWMPPlaylist Item(int lIndex) { return items[lIndex]; }
	}

	public class MediaCollection : IWMPMediaCollection
	{
		private static IEnumerable<IWMPMedia> All()
		{
			return LibraryFile.Tracks.Select(t => (IWMPMedia)new Media(t)).Concat(Player.Playlists.Select(p => (IWMPMedia)new Media(p)));
		}

		public IWMPPlaylist getAll() { return new Playlist("", All()); }

		/// <summary>The media whose attribute equals the value, in any case.</summary>
		public IWMPPlaylist getByAttribute(string bstrAttribute, string bstrValue)
		{
			return new Playlist(bstrValue, All().Where(m => string.Equals(m.getItemInfo(bstrAttribute), bstrValue, StringComparison.OrdinalIgnoreCase)));
		}

		public IWMPPlaylist getByName(string bstrName) { return getByAttribute("Title", bstrName); }
		public IWMPPlaylist getByAlbum(string bstrAlbum) { return getByAttribute("Album", bstrAlbum); }
	}

	public class PlaylistCollection : IWMPPlaylistCollection
	{
		public IWMPPlaylist newPlaylist(string bstrName)
		{
			Playlist p = new Playlist(bstrName, new IWMPMedia[0]);
			Player.Playlists.Add(p);
			return p;
		}

		public IWMPPlaylistArray getAll() { return new PlaylistArray(Player.Playlists); }
		public IWMPPlaylistArray getByName(string bstrName) { return new PlaylistArray(Player.Playlists.Where(p => p.name == bstrName)); }
		public void remove(IWMPPlaylist pItem) { Player.Playlists.Remove((Playlist)pItem); }
	}

	public class Controls : IWMPControls
	{
		public double currentPosition
		{
			// Position does not advance while playing in this stub, unlike Windows Media Player,
			// where currentPosition grows as the media plays; here it changes only when set,
			// stopped or a new item is played.
			get { return Player.Position; }
			set { Player.Position = Player.Current == null ? 0 : Math.Max(0, Math.Min(Player.Current.duration, value)); }
		}

		public IWMPMedia currentItem { get { return Player.Current; } set { playItem(value); } }

		public void play()
		{
			if (Player.Current == null && Player.List.count > 0) Player.Current = Player.List[0];
			if (Player.Current != null) Player.State = WMPPlayState.wmppsPlaying;
		}

		public void pause() { if (Player.State == WMPPlayState.wmppsPlaying) Player.State = WMPPlayState.wmppsPaused; }
		public void stop() { Player.State = WMPPlayState.wmppsStopped; Player.Position = 0; }
		public void next() { Step(1); }
		public void previous() { Step(-1); }

		public void playItem(IWMPMedia pIWMPMedia)
		{
			Player.Current = pIWMPMedia;
			Player.Position = 0;
			Player.State = WMPPlayState.wmppsPlaying;
		}

		/// <summary>Moves through the current playlist, wrapping at either end.</summary>
		private void Step(int by)
		{
			Playlist l = Player.List;
			if (l.count == 0) return;
			int at = Player.Current == null ? -1 : l.Items.IndexOf(Player.Current);
			playItem(l[((at + by) % l.count + l.count) % l.count]);
		}
	}

	public class Settings : IWMPSettings
	{
		public int volume { get { return Player.Volume; } set { Player.Volume = Math.Max(0, Math.Min(100, value)); } }
		public bool getMode(string bstrMode) { bool on; return Player.Modes.TryGetValue(bstrMode.ToLowerInvariant(), out on) && on; }
		public void setMode(string bstrMode, bool varfMode) { Player.Modes[bstrMode.ToLowerInvariant()] = varfMode; }
	}

	/// <summary>What the one running player holds.</summary>
	internal static class Player
	{
		public static readonly List<Playlist> Playlists = new List<Playlist>();
		public static readonly Dictionary<string, bool> Modes = new Dictionary<string, bool>();
		// The player always has a current playlist, empty until one is set.
		public static Playlist List = Playlist.Empty();
		public static IWMPMedia Current;
		public static WMPPlayState State = WMPPlayState.wmppsStopped;
		public static double Position;
		public static int Volume = 50;
	}

	public class WindowsMediaPlayerClass : WindowsMediaPlayer
	{
		public IWMPControls controls { get { return new Controls(); } }
		public IWMPSettings settings { get { return new Settings(); } }
		public IWMPMediaCollection mediaCollection { get { return new MediaCollection(); } }
		public IWMPPlaylistCollection playlistCollection { get { return new PlaylistCollection(); } }
		public WMPPlayState playState { get { return Player.State; } }
		public bool enabled { get; set; }

		public IWMPMedia currentMedia { get { return Player.Current; } set { new Controls().playItem(value); } }

		/// <summary>
		/// Setting a playlist makes its first item current, stopped; a user playlist listed in it
		/// as an item stands for its own items.
		/// </summary>
		public IWMPPlaylist currentPlaylist
		{
			get { return Player.List; }
			set
			{
				Playlist p = (Playlist)value;
				Player.List = p == null ? Playlist.Empty() : !p.Items.Any(m => ((Media)m).List != null) ? p : new Playlist(value.name, ((Playlist)value).Items.SelectMany(m => ((Media)m).List != null ? ((Media)m).List.Items : new List<IWMPMedia> { m }));
				Player.Current = Player.List.count > 0 ? Player.List[0] : null;
				Player.State = WMPPlayState.wmppsStopped;
				Player.Position = 0;
			}
		}

		public void close() { new Controls().stop(); Player.Current = null; Player.List = Playlist.Empty(); }
	}
}
