// Stand-in for the TormeTor web-server ActiveX component, which cannot be had on this machine.
// ManagedWebServer serves real HTTP through System.Net.HttpListener and raises the component's
// events on the sink AxWebServer hands it, on the thread that called Start (through its
// SynchronizationContext), as the control raised them on the UI thread.
using System;
using System.IO;
using System.Net;
using System.Threading;

namespace TormeTor
{
	/// <summary>
	/// Serves real HTTP through HttpListener. Start closes any earlier listener and captures the
	/// calling thread's SynchronizationContext. It then runs a background thread that takes each
	/// request and queues it to the thread pool. Serve wraps the request in the managed session,
	/// request and response objects and raises the verb's event on Sink through that context, or
	/// directly when there was none. When the handler set Delay, it waits up to 30 seconds for
	/// Send. Reply then writes the status, headers, cookies and body, and a response left with no
	/// body and unsent is answered from a file under RootDirectory or with 404.
	/// </summary>
	public class ManagedWebServer : IWebServer
	{
		/// <summary>Receives Get, Post, Head, Put and the other verbs' requests.</summary>
		public _IWebServerEvents Sink;

		private HttpListener listener;
		private SynchronizationContext context;
		private int localPort, count;
		private string localAddress = "";

		public bool ClientAuthentication { get; set; }
		public Certificate Certificate { get; set; }
		public int MaxIdleTime { get; set; }
		public string LogDirectory { get; set; }
		public string RootDirectory { get; set; }
		public ProtocolConstants Protocol { get; set; }
		public DartStrings DefaultFiles { get { return null; } }
		public Sessions Sessions { get { return null; } }
		public int Count { get { return count; } }
		public int SecureCount { get { return 0; } }
		public int MaxMemBuffer { get; set; }
		public string LocalAddress { get { return localAddress; } }
		public string LocalSecureAddress { get { return ""; } }
		public int LocalPort { get { return localPort; } }
		public int LocalSecurePort { get { return 0; } }
		public bool PlaceCookies { get; set; }
		public bool PutLength { get; set; }
		public bool UseTemp { get; set; }
		public bool UseSessions { get; set; }

		/// <summary>
		/// Listens on http://LocalAddress:LocalPort/ (every address when it is empty); the program
		/// asks for no secure port, and none is served.
		/// </summary>
		public void Start(int LocalPort, int LocalSecurePort, string LocalAddress, string LocalSecureAddress, int Backlog = 0, int SecureBacklog = 0)
		{
			Stop();
			context = SynchronizationContext.Current;
			HttpListener l = new HttpListener();
			string host = string.IsNullOrEmpty(LocalAddress) ? "+" : LocalAddress;
			l.Prefixes.Add("http://" + host + ":" + LocalPort + "/");
			l.Start();
			listener = l;
			localPort = LocalPort; localAddress = LocalAddress ?? "";
			Thread t = new Thread(() => Listen(l));
			t.IsBackground = true;
			t.Start();
		}

		public void Stop()
		{
			HttpListener l = listener;
			listener = null;
			if (l != null) l.Close();
		}

		public void Pause() { throw new NotSupportedException("Pause is not part of the stand-in"); }
		public void About() { throw new NotSupportedException("About is not part of the stand-in"); }
		public void Trace(ref object Result, bool Send, bool Receive, string SendPrompt, string ReceivePrompt) { throw new NotSupportedException("Trace is not part of the stand-in"); }

		private void Listen(HttpListener l)
		{
			while (l.IsListening)
			{
				HttpListenerContext c;
				try { c = l.GetContext(); }
				catch (Exception) { return; }
				ThreadPool.QueueUserWorkItem(delegate { Serve(c); });
			}
		}

		private void Serve(HttpListenerContext c)
		{
			Interlocked.Increment(ref count);
			try
			{
				ManagedSession session = new ManagedSession();
				ManagedRequest request = new ManagedRequest(c.Request);
				ManagedResponse response = new ManagedResponse();
				SendOrPostCallback raise = delegate { Raise(c.Request.HttpMethod, session, request, response); };
				try
				{
					if (context != null) context.Send(raise, null); else raise(null);
				}
				catch (Exception) { }
				if (response.Delay) response.WaitSent(30000);
				Reply(c, request, response);
			}
			catch (Exception) { }
			finally
			{
				Interlocked.Decrement(ref count);
				try { c.Response.Close(); } catch (Exception) { }
			}
		}

		private void Raise(string method, Session session, Request request, Response response)
		{
			_IWebServerEvents sink = Sink;
			if (sink == null) return;
			switch (method)
			{
				case "GET": sink.Get(session, request, response); break;
				case "POST": sink.Post(session, request, response); break;
				case "HEAD": sink.Head(session, request, response); break;
				case "PUT": sink.Put(session, request, response); break;
				default: sink.Request(method, session, request, response); break;
			}
		}

		/// <summary>
		/// A response the handlers filled is sent as it stands; one they left empty is answered from
		/// RootDirectory, as the component serves the files there, or with 404.
		/// </summary>
		private void Reply(HttpListenerContext c, ManagedRequest request, ManagedResponse response)
		{
			HttpListenerResponse r = c.Response;
			byte[] body;
			string type = null;
			if (response.Body == null && !response.Sent)
			{
				string file = FileUnderRoot(request.FileName);
				if (file != null)
				{
					body = File.ReadAllBytes(file);
					r.StatusCode = 200;
				}
				else
				{
					body = System.Text.Encoding.UTF8.GetBytes("404 Not Found");
					r.StatusCode = 404;
				}
			}
			else
			{
				ManagedDartStream stream = response.Body as ManagedDartStream;
				body = stream != null ? stream.ToArray() : System.Text.Encoding.UTF8.GetBytes(Convert.ToString(response.Body) ?? "");
				r.StatusCode = (int)response.Status;
			}
			foreach (string[] field in ((ManagedHeaderFields)response.Header).Fields)
			{
				if (string.Equals(field[0], "Content-Type", StringComparison.OrdinalIgnoreCase)) type = field[1];
				else r.AddHeader(field[0], field[1]);
			}
			r.ContentType = type ?? ContentType(request.FileName);
			foreach (Cookie cookie in (ManagedCookies)response.Cookies)
				r.AppendHeader("Set-Cookie", cookie.Name + "=" + Uri.EscapeDataString(cookie.Value ?? "") + "; path=/" +
					(cookie.Expires > DateTime.MinValue ? "; expires=" + cookie.Expires.ToUniversalTime().ToString("R") : ""));
			r.ContentLength64 = body.Length;
			if (c.Request.HttpMethod != "HEAD") r.OutputStream.Write(body, 0, body.Length);
		}

		private string FileUnderRoot(string name)
		{
			if (string.IsNullOrEmpty(RootDirectory)) return null;
			string root = Path.GetFullPath(RootDirectory.Replace('\\', '/')).TrimEnd('/') + "/";
			string file = Path.GetFullPath(root + name.TrimStart('/'));
			return file.StartsWith(root, StringComparison.Ordinal) && File.Exists(file) ? file : null;
		}

		private static string ContentType(string name)
		{
			switch (Path.GetExtension(name).ToLowerInvariant())
			{
				case ".xml": return "text/xml";
				case ".css": return "text/css";
				case ".js": return "application/javascript";
				case ".jpg": return "image/jpeg";
				case ".gif": return "image/gif";
				case ".png": return "image/png";
				case ".swf": return "application/x-shockwave-flash";
				case ".html": case "": return "text/html";
				default: return "text/plain";
			}
		}
	}
}
