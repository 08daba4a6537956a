/*
 * Bridges a COM web server and certificate component into .NET. The sink helper receives the
 * component's event callbacks and passes each one to the managed delegate stored in its matching
 * field, and does nothing when that field is null. The two classes below have no managed bodies:
 * their extern methods are routed by the runtime to the underlying COM object through the listed
 * dispatch IDs. The cookie collection also exposes an enumerator, so it can be walked with
 * foreach.
 */
namespace TormeTor
{
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// FHidden keeps the helper out of type library browsing. ClassInterfaceType.None means COM
    /// reaches it only through the event interface it implements, not through a generated class
    /// interface.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden), ClassInterface(ClassInterfaceType.None)]
    public sealed class _IWebServerEvents_SinkHelper : _IWebServerEvents
    {
        /// <summary>
        /// Each delegate field is public, so outside code can attach or detach a handler directly;
        /// a null field means that event is silently dropped.
        /// </summary>
        public _IWebServerEvents_ErrorEventHandler m_ErrorDelegate;

        public _IWebServerEvents_HeadEventHandler m_HeadDelegate;

        public _IWebServerEvents_GetEventHandler m_GetDelegate;

        public _IWebServerEvents_PostEventHandler m_PostDelegate;

        public _IWebServerEvents_PutEventHandler m_PutDelegate;

        public _IWebServerEvents_RequestEventHandler m_RequestDelegate;

        public _IWebServerEvents_SessionInitEventHandler m_SessionInitDelegate;

        public _IWebServerEvents_SessionEndEventHandler m_SessionEndDelegate;

        public _IWebServerEvents_AuthenticateEventHandler m_AuthenticateDelegate;

        /// <summary>
        /// This class sets this to zero in the constructor and never touches it again, so any
        /// connection cookie has to be stored here by whatever code wires the sink up.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Internal, so only code in this assembly can create a sink; it starts with every handler
        /// null, so all incoming events are ignored until a delegate is assigned.
        /// </summary>
        internal _IWebServerEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_ErrorDelegate = null;
            this.m_HeadDelegate = null;
            this.m_GetDelegate = null;
            this.m_PostDelegate = null;
            this.m_PutDelegate = null;
            this.m_RequestDelegate = null;
            this.m_SessionInitDelegate = null;
            this.m_SessionEndDelegate = null;
            this.m_AuthenticateDelegate = null;
        }

        /// <summary>
        /// The component can raise an event with no subscriber. The null check keeps a missing
        /// handler from throwing a NullReferenceException back into the COM caller, and every event
        /// method below follows the same pattern.
        /// </summary>
        public void Error(Session pSession, ErrorConstants Number, string Description)
        {
            if (this.m_ErrorDelegate != null)
            {
                this.m_ErrorDelegate.Invoke(pSession, Number, Description);
            }
        }

        public void Head(Session pSession, Request pRequest, Response pResponse)
        {
            if (this.m_HeadDelegate != null)
            {
                this.m_HeadDelegate.Invoke(pSession, pRequest, pResponse);
            }
        }

        public void Get(Session pSession, Request pRequest, Response pResponse)
        {
            if (this.m_GetDelegate != null)
            {
                this.m_GetDelegate.Invoke(pSession, pRequest, pResponse);
            }
        }

        public void Post(Session pSession, Request pRequest, Response pResponse)
        {
            if (this.m_PostDelegate != null)
            {
                this.m_PostDelegate.Invoke(pSession, pRequest, pResponse);
            }
        }

        public void Put(Session pSession, Request pRequest, Response pResponse)
        {
            if (this.m_PutDelegate != null)
            {
                this.m_PutDelegate.Invoke(pSession, pRequest, pResponse);
            }
        }

        /// <summary>
        /// Unlike the verb-specific events, this one also passes the method name as a string, so
        /// one handler receives the verb as text alongside the same session, request and response
        /// arguments.
        /// </summary>
        public void Request(string Method, Session pSession, Request pRequest, Response pResponse)
        {
            if (this.m_RequestDelegate != null)
            {
                this.m_RequestDelegate.Invoke(Method, pSession, pRequest, pResponse);
            }
        }

        public void SessionInit(Session pSession)
        {
            if (this.m_SessionInitDelegate != null)
            {
                this.m_SessionInitDelegate.Invoke(pSession);
            }
        }

        public void SessionEnd(Session pSession)
        {
            if (this.m_SessionEndDelegate != null)
            {
                this.m_SessionEndDelegate.Invoke(pSession);
            }
        }

        /// <summary>
        /// Only the delegate can change bValid; with no handler attached, bValid goes back to the
        /// component exactly as it came in.
        /// </summary>
        public void Authenticate(Certificate pRemoteCertificate, bool bTrustedRoot, bool bValidDate, bool bValidSignature, ref bool bValid)
        {
            // bValid is passed by ref straight through, so whatever the handler assigns is what
            // the component reads once this call returns.
            if (this.m_AuthenticateDelegate != null)
            {
                this.m_AuthenticateDelegate.Invoke(pRemoteCertificate, bTrustedRoot, bValidDate, bValidSignature, ref bValid);
            }
        }
    }

    /// <summary>
    /// The extern methods use InternalCall with MethodCodeType.Runtime, so they carry no managed
    /// body and the runtime forwards each call to the COM object by its DispId.
    /// </summary>
    [ComImport, Guid("93D50104-C927-11D3-912C-00105A17B608"), TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed), ClassInterface(ClassInterfaceType.None)]
    public class CertificateStoreClass : ICertificateStore, CertificateStore
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        public virtual extern void Refresh();
        /// <summary>
        /// The Optional parameters may be left out by callers; what values the component uses for
        /// them is decided by the component, not by this declaration.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(7)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Certificate CreateCert([MarshalAs(UnmanagedType.BStr)] string Name, KeyUsageConstants Usage, [MarshalAs(UnmanagedType.Interface), Optional] Certificate CACertificate, [Optional] int Lifetime, [Optional] bool UseSignatureKey, [Optional] ProviderConstants Provider);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(5)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Certificate Find([MarshalAs(UnmanagedType.BStr)] string Name, StoreLocationConstants Location, [MarshalAs(UnmanagedType.BStr)] string IssuedBy, [MarshalAs(UnmanagedType.BStr)] string SerialNumber);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(8)]
        public virtual extern void DeleteCert([MarshalAs(UnmanagedType.Interface)] Certificate Cert);
        /// <summary>
        /// The file name and the optional password are both marshaled as BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(9)]
        public virtual extern void Load([MarshalAs(UnmanagedType.BStr)] string CertFileName, [MarshalAs(UnmanagedType.BStr), Optional] string Password);
    }

    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), DefaultMember("Item"), ClassInterface(ClassInterfaceType.None), Guid("01512C54-A0E9-11D3-9114-00105A17B608")]
    public partial class CookiesClass : ICookies, Cookies, System.Collections.IEnumerable
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        public virtual extern System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// DispId(0) makes Item the default member, matching the DefaultMember attribute on the
        /// class. Index is marshaled as a VARIANT, so the parameter type itself does not limit what
        /// kind of key can be passed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Cookie Item([MarshalAs(UnmanagedType.Struct), In] object Index);
        /// <summary>
        /// Takes the same VARIANT-marshaled index as Item and returns a Cookie interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Cookie Remove([MarshalAs(UnmanagedType.Struct), In] object Index);
        /// <summary>
        /// The In attribute marks the cookie as passed into the component only; it is marshaled as
        /// an interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        public virtual extern void Add([MarshalAs(UnmanagedType.Interface), In] Cookie Cookie);
    }
}
