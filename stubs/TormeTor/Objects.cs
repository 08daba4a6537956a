// Stand-in for the objects the TormeTor web-server component hands to its events (session,
// request, response, header fields, variables, cookies) and for its stream, which cannot be had on
// this machine. They implement the component's interfaces over managed data.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace TormeTor
{
	public class ManagedSession : Session
	{
		public int IdleTime { get; set; }
	}

	public class ManagedRequest : Request
	{
		private readonly string fileName;
		private readonly ManagedHttpVariables variables = new ManagedHttpVariables();
		private readonly ManagedHeaderFields header = new ManagedHeaderFields();
		private readonly ManagedCookies cookies = new ManagedCookies();

		/// <summary>
		/// FileName is the path as the browser sent it, decoded (dot segments stay); variables come
		/// from the query string and from a urlencoded POST body.
		/// </summary>
		public ManagedRequest(HttpListenerRequest r)
		{
			fileName = Uri.UnescapeDataString(r.RawUrl.Split('?')[0]);
			variables.Parse(r.Url.Query.TrimStart('?'));
			if (r.HasEntityBody && (r.ContentType ?? "").StartsWith("application/x-www-form-urlencoded", StringComparison.OrdinalIgnoreCase))
				using (StreamReader reader = new StreamReader(r.InputStream, Encoding.UTF8))
					variables.Parse(reader.ReadToEnd());
			foreach (string name in r.Headers.AllKeys)
				header.Fields.Add(new string[] { name, r.Headers[name] });
			foreach (System.Net.Cookie c in r.Cookies)
				cookies.Add(new CookieClass { Name = c.Name, Value = Uri.UnescapeDataString(c.Value) });
		}

		public string FileName { get { return fileName; } }
		public HttpVariables Variables { get { return variables; } }
		public HttpHeaderFields Header { get { return header; } }
		public Cookies Cookies { get { return cookies; } }
	}

	public class ManagedResponse : Response
	{
		private readonly ManualResetEvent sent = new ManualResetEvent(false);
		private readonly ManagedHeaderFields header = new ManagedHeaderFields();
		private readonly ManagedCookies cookies = new ManagedCookies();

		public ManagedResponse() { Status = HttpStatusConstants.httpOK; }

		public bool Delay { get; set; }
		public HttpStatusConstants Status { get; set; }
		public object Body { get; set; }
		public HttpHeaderFields Header { get { return header; } }
		public Cookies Cookies { get { return cookies; } }
		public bool Sent { get { return sent.WaitOne(0); } }

		public void Send() { sent.Set(); }

		internal void WaitSent(int milliseconds) { sent.WaitOne(milliseconds); }
	}

	public class ManagedHttpVariable : HttpVariable
	{
		public string Name { get; set; }
		public string Value { get; set; }
	}

	public class ManagedHttpVariables : HttpVariables
	{
		private readonly List<HttpVariable> items = new List<HttpVariable>();

		internal void Parse(string data)
		{
			foreach (string pair in data.Split('&'))
			{
				if (pair.Length == 0) continue;
				int eq = pair.IndexOf('=');
				string name = eq < 0 ? pair : pair.Substring(0, eq), value = eq < 0 ? "" : pair.Substring(eq + 1);
				items.Add(new ManagedHttpVariable { Name = Decode(name), Value = Decode(value) });
			}
		}

		private static string Decode(string s) { return Uri.UnescapeDataString(s.Replace('+', ' ')); }

		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
		public void Add(HttpVariable HttpVariable) { throw new NotSupportedException(); }
		public void Remove(object Index) { throw new NotSupportedException(); }
		public HttpVariable Index(int Index) { throw new NotSupportedException(); }
	}

	/// <summary>
	/// Header fields as name and value pairs; a label names its field by its words joined with
	/// hyphens (httpContentType is Content-Type).
	/// </summary>
	public class ManagedHeaderFields : HttpHeaderFields
	{
		internal readonly List<string[]> Fields = new List<string[]>();

		internal static string FieldName(HttpLabelConstants label)
		{
			return Regex.Replace(label.ToString().Substring(4), "(?<=[a-z])(?=[A-Z])", "-");
		}

		public string Item(int Index) { throw new NotSupportedException(); }

		/// <summary>The program adds its fields without Unique.</summary>
		public int Add(HttpLabelConstants Label, string Value, bool Unique)
		{
			Fields.Add(new string[] { FieldName(Label), Value });
			return Fields.Count - 1;
		}

		public void Clear() { throw new NotSupportedException(); }
		public string Remove(HttpLabelConstants Label, int Index) { throw new NotSupportedException(); }

		/// <summary>
		/// The value of the first field named by Label (or by LabelString when Label is httpNull)
		/// after StartAfter, which is set past the field found; "" when there is none.
		/// </summary>
		public string Find(HttpLabelConstants Label, string LabelString, ref int StartAfter)
		{
			string name = Label == HttpLabelConstants.httpNull ? LabelString : FieldName(Label);
			for (int i = Math.Max(StartAfter, 0); i < Fields.Count; i++)
			{
				if (string.Equals(Fields[i][0], name, StringComparison.OrdinalIgnoreCase))
				{
					StartAfter = i + 1;
					return Fields[i][1];
				}
			}
			return "";
		}

		public IEnumerator GetEnumerator() { return Fields.GetEnumerator(); }
	}

	public class CookieClass : Cookie
	{
		public string Name { get; set; }
		public string Value { get; set; }
		public DateTime Expires { get; set; }
	}

	/// <summary>Cookies by position (an Integer) or by name (a String); a missing name gives Nothing.</summary>
	public class ManagedCookies : Cookies
	{
		private readonly List<Cookie> items = new List<Cookie>();

		public int Count { get { return items.Count; } }

		public Cookie Item(object Index)
		{
			string name = Index as string;
			if (name == null) return items[Convert.ToInt32(Index)];
			return items.Find(c => c.Name == name);
		}

		public void Add(Cookie Cookie) { items.Add(Cookie); }

		public Cookie Remove(object Index) { throw new NotSupportedException(); }

		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>
	/// The component's stream over memory: Write appends a string or bytes, which the server sends.
	/// The members the program does not call are not part of the stand-in.
	/// </summary>
	public class ManagedDartStream : DartStream
	{
		private readonly MemoryStream data = new MemoryStream();

		public int Write(object Buffer, int Count)
		{
			byte[] bytes = Buffer as byte[] ?? Encoding.UTF8.GetBytes(Convert.ToString(Buffer));
			int n = Count > 0 ? Math.Min(Count, bytes.Length) : bytes.Length;
			data.Seek(0, SeekOrigin.End);
			data.Write(bytes, 0, n);
			return n;
		}

		public byte[] ToArray() { return data.ToArray(); }

		public object ReadBytes(int Count) { throw new NotSupportedException(); }
		public int Read(ref object Buffer, int Count) { throw new NotSupportedException(); }
		public string ReadString(int Count) { throw new NotSupportedException(); }
		public void Clear() { throw new NotSupportedException(); }
		public int get_SizeEx() { throw new NotSupportedException(); }
		public void SyncWrite(ref byte pcbuffer, int lbufferlength) { throw new NotSupportedException(); }
		public void AsyncRead(ref byte pcbuffer, int lbufferlength, ref DartStream handle) { throw new NotSupportedException(); }
		public void AsyncWrite(ref byte pcbuffer, int lbufferlength) { throw new NotSupportedException(); }
		public void MemoryRead(ref byte pcbuffer, int lbufferlength) { throw new NotSupportedException(); }
		public void MemoryWrite(ref byte pcbuffer, int lbufferlength) { throw new NotSupportedException(); }
		public void CRead(ref byte pcbuffer, int lbufferlength, ref DartStream handle, bool Wait) { throw new NotSupportedException(); }
		public void CWrite(ref byte pcbuffer, int lbufferlength) { throw new NotSupportedException(); }
		public void put_FileNameEx(string newVal) { throw new NotSupportedException(); }
		public void Open(string FileName) { throw new NotSupportedException(); }
		public void Close() { throw new NotSupportedException(); }
		public void OpenExisting() { throw new NotSupportedException(); }
		public bool get_Locked() { throw new NotSupportedException(); }
	}
}
