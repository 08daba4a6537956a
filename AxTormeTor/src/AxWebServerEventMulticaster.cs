/*
 * Receives event callbacks from the web server component and hands each one to the owning
 * AxWebServer. Each callback packs its arguments into a matching event object and passes it to the
 * parent's Raise method, with the parent as sender. Authenticate also reads the event object's
 * valid flag back into its ref parameter after that call.
 */
using System.Runtime.InteropServices;

namespace AxTormeTor {
    /// <summary>
    /// An implementation of the interface that sinks events from ActiveX controls.
    /// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class AxWebServerEventMulticaster : TormeTor._IWebServerEvents {
		
		/// <summary>
		/// Owner set once by the constructor; every callback dereferences it, so it must be
		/// non-null before any event arrives.
		/// </summary>
		private AxWebServer parent;
		
        public AxWebServerEventMulticaster(AxWebServer parent) {
            this.parent = parent;
        }

		public virtual void Error(TormeTor.Session session, TormeTor.ErrorConstants number, string description) {
			_IWebServerEvents_ErrorEvent e = new _IWebServerEvents_ErrorEvent(session, number, description);
			parent.RaiseOnError(this.parent, e);
		}

		public virtual void Head(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response) {
			_IWebServerEvents_HeadEvent e = new _IWebServerEvents_HeadEvent(session, request, response);
			parent.RaiseOnHead(this.parent, e);
		}

		public virtual void Get(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response) {
			_IWebServerEvents_GetEvent e = new _IWebServerEvents_GetEvent(session, request, response);
			parent.RaiseOnGet(this.parent, e);
		}

		public virtual void Post(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response) {
			_IWebServerEvents_PostEvent e = new _IWebServerEvents_PostEvent(session, request, response);
			parent.RaiseOnPost(this.parent, e);
		}

		public virtual void Put(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response) {
			_IWebServerEvents_PutEvent e = new _IWebServerEvents_PutEvent(session, request, response);
			parent.RaiseOnPut(this.parent, e);
		}

        /// <summary>
        /// Unlike the per-verb callbacks, this one also receives the method name as text and
        /// carries it in the event object.
        /// </summary>
        public virtual void Request(string method, TormeTor.Session session, TormeTor.Request request, TormeTor.Response response) {
            _IWebServerEvents_RequestEvent e = new _IWebServerEvents_RequestEvent(method, session, request, response);
            parent.RaiseOnRequest(this.parent, e);
        }

		public virtual void SessionInit(TormeTor.Session session) {
			_IWebServerEvents_SessionInitEvent e = new _IWebServerEvents_SessionInitEvent(session);
			parent.RaiseOnSessionInit(this.parent, e);
		}

		public virtual void SessionEnd(TormeTor.Session session) {
			_IWebServerEvents_SessionEndEvent e = new _IWebServerEvents_SessionEndEvent(session);
			parent.RaiseOnSessionEnd(this.parent, e);
		}

		public virtual void Authenticate(TormeTor.Certificate remoteCertificate, bool trustedRoot, bool validDate, bool validSignature, ref bool valid) {
			_IWebServerEvents_AuthenticateEvent e = new _IWebServerEvents_AuthenticateEvent(remoteCertificate, trustedRoot, validDate, validSignature, valid);
			parent.RaiseOnAuthenticate(this.parent, e);
            // Copies the flag back after the parent's Raise call, so a change made there reaches
            // the COM caller through the ref parameter. For example, if valid enters as true and
            // e.valid is set to false, the caller reads false.
            valid = e.valid;
		}
	}
}
