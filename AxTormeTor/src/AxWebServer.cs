using System;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Windows.Forms;
namespace AxTormeTor
{


    /// <summary>
    /// Windows Forms host for the web server ActiveX control. The CLSID in the attribute and the
    /// one passed to the base constructor must stay identical, or the designer and the runtime
    /// would create different controls.
    /// </summary>
    [DefaultEvent("Error")]
    [AxHost.ClsidAttribute("{e0e04098-a0f5-11d3-9114-00105a17b608}")]
    [DesignTimeVisible(true)]
    public partial class AxWebServer : AxHost
	{

		/// <summary>
		/// Null until AttachInterfaces succeeds, which happens only once the host has created the
		/// control. Every member checks it and throws InvalidActiveXStateException rather than
		/// reaching the control too early.
		/// </summary>
		private TormeTor.IWebServer ocx = null;

		/// <summary>
		/// Receives the control's COM events and hands each one to the matching RaiseOn method
		/// below.
		/// </summary>
		private  AxWebServerEventMulticaster eventMulticaster;

		/// <summary>
		/// Keeps the event connection open. Disconnecting it is the only way DetachSink ends event
		/// delivery.
		/// </summary>
		private AxHost.ConnectionPointCookie cookie;

		public AxWebServer()
			: base("e0e04098-a0f5-11d3-9114-00105a17b608")
		{
			// Hooks the designer's About verb to About(), which needs a live control like every
			// other call.
			SetAboutBoxDelegate(new AboutBoxDelegate(About));
		}

		/// <summary>
		/// Each DispId must equal the dispatch id of the same member on IWebServer. Hidden
		/// serialization keeps these values out of designer-generated code, so they must be set in
		/// code after the control exists.
		/// </summary>
		[DispId(1)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool ClientAuthentication
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ClientAuthentication", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.ClientAuthentication;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("ClientAuthentication", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.ClientAuthentication = value;
			}
		}

		/// <summary>
		/// Hidden from the property grid as well as from serialization, so a certificate can only
		/// be assigned in code.
		/// </summary>
		[DispId(2)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TormeTor.Certificate Certificate
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Certificate", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.Certificate;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Certificate", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.Certificate = value;
			}
		}

		[DispId(3)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int MaxIdleTime
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MaxIdleTime", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.MaxIdleTime;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MaxIdleTime", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.MaxIdleTime = value;
			}
		}

		[DispId(4)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string LogDirectory
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LogDirectory", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.LogDirectory;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LogDirectory", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.LogDirectory = value;
			}
		}

		[DispId(5)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string RootDirectory
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("RootDirectory", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.RootDirectory;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("RootDirectory", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.RootDirectory = value;
			}
		}

		[DispId(6)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TormeTor.ProtocolConstants Protocol
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Protocol", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.Protocol;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Protocol", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.Protocol = value;
			}
		}

		/// <summary>
		/// Get-only. Callers change the collection the control returns rather than replacing it.
		/// </summary>
		[DispId(7)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TormeTor.DartStrings DefaultFiles
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("DefaultFiles", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.DefaultFiles;
			}
		}

		/// <summary>
		/// Get-only and hidden from the property grid. The contents belong to the control.
		/// </summary>
		[DispId(8)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual TormeTor.Sessions Sessions
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Sessions", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.Sessions;
			}
		}

		/// <summary>
		/// Read-only counts reported by the control. Setting them has no meaning, so there is no
		/// setter.
		/// </summary>
		[DispId(11)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int Count
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("Count", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.Count;
			}
		}

		[DispId(12)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int SecureCount
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("SecureCount", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.SecureCount;
			}
		}

		[DispId(13)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int MaxMemBuffer
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MaxMemBuffer", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.MaxMemBuffer;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("MaxMemBuffer", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.MaxMemBuffer = value;
			}
		}

		[DispId(17)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string LocalAddress
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LocalAddress", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.LocalAddress;
			}
		}

		[DispId(18)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual string LocalSecureAddress
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LocalSecureAddress", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.LocalSecureAddress;
			}
		}

		[DispId(19)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int LocalPort
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LocalPort", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.LocalPort;
			}
		}

		[DispId(20)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int LocalSecurePort
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("LocalSecurePort", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.LocalSecurePort;
			}
		}

		[DispId(21)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool PlaceCookies
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("PlaceCookies", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.PlaceCookies;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("PlaceCookies", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.PlaceCookies = value;
			}
		}

		[DispId(22)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool PutLength
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("PutLength", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.PutLength;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("PutLength", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.PutLength = value;
			}
		}

		[DispId(24)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool UseTemp
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UseTemp", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.UseTemp;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UseTemp", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.UseTemp = value;
			}
		}

		[DispId(25)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual bool UseSessions
		{
			get
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UseSessions", AxHost.ActiveXInvokeKind.PropertyGet);
				}
				return ocx.UseSessions;
			}
			set
			{
				if (ocx == null)
				{
					throw new AxHost.InvalidActiveXStateException("UseSessions", AxHost.ActiveXInvokeKind.PropertySet);
				}
				ocx.UseSessions = value;
			}
		}

		/// <summary>
		/// Raised from the RaiseOn methods below. With no subscriber, the event is dropped without
		/// error.
		/// </summary>
		public event _IWebServerEvents_ErrorEventHandler Error;

		public event _IWebServerEvents_HeadEventHandler Head;

		public event _IWebServerEvents_GetEventHandler Get;

		public event _IWebServerEvents_PostEventHandler Post;

		public event _IWebServerEvents_PutEventHandler Put;

		public event _IWebServerEvents_RequestEventHandler Request;

		public event _IWebServerEvents_SessionInitEventHandler SessionInit;

		public event _IWebServerEvents_SessionEndEventHandler SessionEnd;

		public event _IWebServerEvents_AuthenticateEventHandler Authenticate;

		/// <summary>
		/// Convenience overload that starts with fixed arguments in the order of the full overload:
		/// port 80, secure port 443, empty addresses and zero backlogs.
		/// </summary>
		public virtual void Start()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Start", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			// Positional, so the order must match IWebServer.Start: localPort, localSecurePort,
			// localAddress, localSecureAddress, backlog, secureBacklog.
			object[] args = new object[6] { 80, 443, "", "", 0, 0 };
			// Looked up by name only. An added overload named Start on IWebServer would make this
			// lookup ambiguous and throw.
			System.Reflection.MethodInfo start = typeof(TormeTor.IWebServer).GetMethod("Start");
			// Unlike the direct call in the other overload, an error from the control arrives here
			// wrapped in TargetInvocationException.
			start.Invoke(ocx, args);
		}

		/// <summary>
		/// Passes every argument straight to the control. No range or null checks are done here.
		/// </summary>
		public virtual void Start(int localPort, int localSecurePort, string localAddress, string localSecureAddress, int backlog = 0, int secureBacklog = 0)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Start", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Start(localPort, localSecurePort, localAddress, localSecureAddress, backlog, secureBacklog);
		}

		public virtual void Stop()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Stop", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Stop();
		}

		public virtual void Pause()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Pause", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Pause();
		}

		public virtual void About()
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("About", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.About();
		}

		/// <summary>
		/// Short form of Trace that passes empty strings for both prompts.
		/// </summary>
		public virtual void Trace(ref object result, bool send, bool receive)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Trace", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			// The first slot is the by-ref result. Reflection writes the control's output back
			// into this array, not into the caller's variable.
			object[] args = new object[5] { result, send, receive, "", "" };
			System.Reflection.MethodInfo trace = typeof(TormeTor.IWebServer).GetMethod("Trace");
			// As with Start, control errors surface wrapped in TargetInvocationException.
			trace.Invoke(ocx, args);
			// Copies the value written back by the control into the caller's ref argument. Without
			// this line, result would keep its input value.
			result = args[0];
		}

		/// <summary>
		/// Full form of Trace. Here the ref argument is updated by the call itself.
		/// </summary>
		public virtual void Trace(ref object result, bool send, bool receive, string sendPrompt, string receivePrompt)
		{
			if (ocx == null)
			{
				throw new AxHost.InvalidActiveXStateException("Trace", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Trace(ref result, send, receive, sendPrompt, receivePrompt);
		}

		/// <summary>
		/// Connects the control's event interface to the multicaster so that the events above can
		/// fire.
		/// </summary>
		protected override void CreateSink()
		{
			try
			{
				// Created before the cookie, because the connection point needs a live sink to
				// connect to.
				this.eventMulticaster = new AxWebServerEventMulticaster(this);
				// A failure here is swallowed. The control still works, but none of the events
				// declared above will ever be raised.
				cookie = new AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(TormeTor._IWebServerEvents));
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Ends event delivery when the host tears the control down. Any failure is ignored so that
		/// teardown can go on.
		/// </summary>
		protected override void DetachSink()
		{
			try
			{
				cookie.Disconnect();
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Fetches the control's interface. If the cast fails, the error is swallowed and ocx stays
		/// null, so later calls throw InvalidActiveXStateException.
		/// </summary>
		protected override void AttachInterfaces()
		{
			try
			{
				this.ocx = (TormeTor.IWebServer)this.GetOcx();
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// The sender is passed through unchanged from the multicaster. The null check skips the
		/// call when no handler is attached.
		/// </summary>
		internal void RaiseOnError(object sender, _IWebServerEvents_ErrorEvent e)
		{
			if (Error != null)
				Error(sender, e);
		}

		internal void RaiseOnHead(object sender, _IWebServerEvents_HeadEvent e)
		{
			if (Head != null)
				Head(sender, e);
		}

		internal void RaiseOnGet(object sender, _IWebServerEvents_GetEvent e)
		{
			if (Get != null)
				Get(sender, e);
		}

		internal void RaiseOnPost(object sender, _IWebServerEvents_PostEvent e)
		{
			if (Post != null)
				Post(sender, e);
		}

		internal void RaiseOnPut(object sender, _IWebServerEvents_PutEvent e)
		{
			if (Put != null)
				Put(sender, e);
		}

		internal void RaiseOnRequest(object sender, _IWebServerEvents_RequestEvent e)
		{
			if (Request != null)
				Request(sender, e);
		}

		internal void RaiseOnSessionInit(object sender, _IWebServerEvents_SessionInitEvent e)
		{
			if (SessionInit != null)
				SessionInit(sender, e);
		}

		internal void RaiseOnSessionEnd(object sender, _IWebServerEvents_SessionEndEvent e)
		{
			if (SessionEnd != null)
				SessionEnd(sender, e);
		}

		internal void RaiseOnAuthenticate(object sender, _IWebServerEvents_AuthenticateEvent e)
		{
			if (Authenticate != null)
				Authenticate(sender, e);
		}

    }
}
