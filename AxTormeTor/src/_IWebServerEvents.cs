namespace AxTormeTor
{
    using System.Windows.Forms;

    /// <summary>
    /// Handler signature for the Error event. The argument type below is a plain class, not derived
    /// from EventArgs.
    /// </summary>
    public delegate void _IWebServerEvents_ErrorEventHandler(object sender, _IWebServerEvents_ErrorEvent e);

    /// <summary>
    /// Holds one Error notification. The fields are public and writable, and this class adds no
    /// checks.
    /// </summary>
    public class _IWebServerEvents_ErrorEvent
    {
        public TormeTor.Session session;

        public TormeTor.ErrorConstants number;

        public string description;

        /// <summary>
        /// Stores the arguments as received. None of them is validated or copied.
        /// </summary>
        public _IWebServerEvents_ErrorEvent(TormeTor.Session session, TormeTor.ErrorConstants number, string description)
        {
            this.session = session;
            this.number = number;
            this.description = description;
        }
    }

    public delegate void _IWebServerEvents_HeadEventHandler(object sender, _IWebServerEvents_HeadEvent e);

    /// <summary>
    /// Head, Get, Post and Put all carry the same three objects: the session, the incoming request
    /// and the response to fill in.
    /// </summary>
    public class _IWebServerEvents_HeadEvent
    {
        public TormeTor.Session session;

        public TormeTor.Request request;

        public TormeTor.Response response;

        public _IWebServerEvents_HeadEvent(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response)
        {
            this.session = session;
            this.request = request;
            this.response = response;
        }
    }

    public delegate void _IWebServerEvents_GetEventHandler(object sender, _IWebServerEvents_GetEvent e);

    public class _IWebServerEvents_GetEvent
    {
        public TormeTor.Session session;

        public TormeTor.Request request;

        public TormeTor.Response response;

        public _IWebServerEvents_GetEvent(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response)
        {
            this.session = session;
            this.request = request;
            this.response = response;
        }
    }

    public delegate void _IWebServerEvents_PostEventHandler(object sender, _IWebServerEvents_PostEvent e);

    public class _IWebServerEvents_PostEvent
    {
        public TormeTor.Session session;

        public TormeTor.Request request;

        public TormeTor.Response response;

        public _IWebServerEvents_PostEvent(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response)
        {
            this.session = session;
            this.request = request;
            this.response = response;
        }
    }

    public delegate void _IWebServerEvents_PutEventHandler(object sender, _IWebServerEvents_PutEvent e);

    public class _IWebServerEvents_PutEvent
    {
        public TormeTor.Session session;

        public TormeTor.Request request;

        public TormeTor.Response response;

        public _IWebServerEvents_PutEvent(TormeTor.Session session, TormeTor.Request request, TormeTor.Response response)
        {
            this.session = session;
            this.request = request;
            this.response = response;
        }
    }

    public delegate void _IWebServerEvents_RequestEventHandler(object sender, _IWebServerEvents_RequestEvent e);

    /// <summary>
    /// The only request event that also carries the method name as a string, so one handler can
    /// serve every method.
    /// </summary>
    public class _IWebServerEvents_RequestEvent
    {
        /// <summary>
        /// Set from the first constructor argument exactly as received. No case or format is
        /// imposed here.
        /// </summary>
        public string method;

        public TormeTor.Session session;

        public TormeTor.Request request;

        public TormeTor.Response response;

        public _IWebServerEvents_RequestEvent(string method, TormeTor.Session session, TormeTor.Request request, TormeTor.Response response)
        {
            this.method = method;
            this.session = session;
            this.request = request;
            this.response = response;
        }
    }

    public delegate void _IWebServerEvents_SessionInitEventHandler(object sender, _IWebServerEvents_SessionInitEvent e);

    /// <summary>
    /// SessionInit and SessionEnd carry only the session object.
    /// </summary>
    public class _IWebServerEvents_SessionInitEvent
    {
        public TormeTor.Session session;

        public _IWebServerEvents_SessionInitEvent(TormeTor.Session session)
        {
            this.session = session;
        }
    }

    public delegate void _IWebServerEvents_SessionEndEventHandler(object sender, _IWebServerEvents_SessionEndEvent e);

    /// <summary>
    /// Same shape as SessionInit, raised through RaiseOnSessionEnd.
    /// </summary>
    public class _IWebServerEvents_SessionEndEvent
    {
        public TormeTor.Session session;

        public _IWebServerEvents_SessionEndEvent(TormeTor.Session session)
        {
            this.session = session;
        }
    }

    public delegate void _IWebServerEvents_AuthenticateEventHandler(object sender, _IWebServerEvents_AuthenticateEvent e);

    /// <summary>
    /// Carries the remote certificate and the result of each check on it, for the Authenticate
    /// event.
    /// </summary>
    public class _IWebServerEvents_AuthenticateEvent
    {
        public TormeTor.Certificate remoteCertificate;

        public bool trustedRoot;

        public bool validDate;

        public bool validSignature;

        /// <summary>
        /// Kept as its own field beside the three individual checks. This class does not derive it
        /// from them.
        /// </summary>
        public bool valid;

        public _IWebServerEvents_AuthenticateEvent(TormeTor.Certificate remoteCertificate, bool trustedRoot, bool validDate, bool validSignature, bool valid)
        {
            this.remoteCertificate = remoteCertificate;
            this.trustedRoot = trustedRoot;
            this.validDate = validDate;
            this.validSignature = validSignature;
            this.valid = valid;
        }
    }
}
