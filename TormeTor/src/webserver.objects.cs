/*
 * Gives managed code typed access to the web server component's COM objects: server and response
 * properties with their dispatch ids, the request, session, cookie, variable and certificate
 * interfaces, and the server's events. WebServerClass members have no managed body, and each
 * DispId matches the one on IWebServer, so a late-bound call by number and a typed call through
 * the interface reach the same member of the component. Subscribing to an event on WebServerClass
 * goes through _IWebServerEvents_Event, and the runtime maps that interface to
 * _IWebServerEvents_EventProvider, whose explicit implementations pass each handler on.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TormeTor
{
	/// <summary>
	/// Properties of the web server interface that AxWebServer reads and writes. The DispIds are the
	/// ones AxWebServer declares for the same members.
	/// </summary>
	public partial interface IWebServer
	{
		/// <summary>
		/// Each id here must equal the DispId of the same property on WebServerClass, because a
		/// late-bound caller reaches the component by that number alone; renumbering one side sends
		/// its calls to a different property.
		/// </summary>
		[DispId(1)] bool ClientAuthentication { get; set; }
		/// <summary>
		/// The certificate crosses as a COM interface pointer in both directions, so the setter
		/// needs an object that implements Certificate, not a plain managed value.
		/// </summary>
		[DispId(2)] Certificate Certificate { [return: MarshalAs(UnmanagedType.Interface)] get; [param: MarshalAs(UnmanagedType.Interface)] set; }
		[DispId(3)] int MaxIdleTime { get; set; }
		/// <summary>
		/// Strings cross as BSTR, the automation string type; a null string crosses as a null BSTR
		/// rather than as an empty one.
		/// </summary>
		[DispId(4)] string LogDirectory { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(5)] string RootDirectory { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(6)] ProtocolConstants Protocol { get; set; }
		/// <summary>
		/// DefaultFiles and Sessions have getters only, so a caller works with the collection
		/// objects the server returns and cannot assign new ones.
		/// </summary>
		[DispId(7)] DartStrings DefaultFiles { [return: MarshalAs(UnmanagedType.Interface)] get; }
		[DispId(8)] Sessions Sessions { [return: MarshalAs(UnmanagedType.Interface)] get; }
		/// <summary>
		/// Count and SecureCount are read-only; the component sets them, and a write through this
		/// interface does not compile.
		/// </summary>
		[DispId(11)] int Count { get; }
		[DispId(12)] int SecureCount { get; }
		[DispId(13)] int MaxMemBuffer { get; set; }
		/// <summary>
		/// The local address and port properties are read-only here and on WebServerClass, and they
		/// come back from the component as BSTR strings and integers.
		/// </summary>
		[DispId(17)] string LocalAddress { [return: MarshalAs(UnmanagedType.BStr)] get; }
		[DispId(18)] string LocalSecureAddress { [return: MarshalAs(UnmanagedType.BStr)] get; }
		[DispId(19)] int LocalPort { get; }
		[DispId(20)] int LocalSecurePort { get; }
		[DispId(21)] bool PlaceCookies { get; set; }
		[DispId(22)] bool PutLength { get; set; }
		[DispId(24)] bool UseTemp { get; set; }
		[DispId(25)] bool UseSessions { get; set; }
	}

	/// <summary>
	/// Class side of the properties above; like the rest of this coclass, the runtime forwards
	/// every call to the component.
	/// </summary>
	public partial class WebServerClass
	{
		/// <summary>
		/// Each extern accessor carries its own MethodImpl(InternalCall); an extern method with
		/// neither this nor DllImport has no body the runtime can bind, and the type then fails to
		/// load.
		/// </summary>
		[DispId(1)] public virtual extern bool ClientAuthentication { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(2)] public virtual extern Certificate Certificate { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(3)] public virtual extern int MaxIdleTime { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(4)] public virtual extern string LogDirectory { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(5)] public virtual extern string RootDirectory { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(6)] public virtual extern ProtocolConstants Protocol { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		/// <summary>
		/// The getter-only properties match IWebServer; if a setter is added on one side only, the
		/// class and the interface no longer describe the same member.
		/// </summary>
		[DispId(7)] public virtual extern DartStrings DefaultFiles { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(8)] public virtual extern Sessions Sessions { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(11)] public virtual extern int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(12)] public virtual extern int SecureCount { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(13)] public virtual extern int MaxMemBuffer { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(17)] public virtual extern string LocalAddress { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(18)] public virtual extern string LocalSecureAddress { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(19)] public virtual extern int LocalPort { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(20)] public virtual extern int LocalSecurePort { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(21)] public virtual extern bool PlaceCookies { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(22)] public virtual extern bool PutLength { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(24)] public virtual extern bool UseTemp { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(25)] public virtual extern bool UseSessions { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }

		/// <summary>
		/// A handler added to one of these events is attached through _IWebServerEvents_Event and
		/// its provider, not stored on this class; each delegate type fixes the argument list that
		/// event hands to the handler.
		/// </summary>
		public virtual extern event _IWebServerEvents_ErrorEventHandler Error;
		public virtual extern event _IWebServerEvents_HeadEventHandler Head;
		public virtual extern event _IWebServerEvents_GetEventHandler Get;
		public virtual extern event _IWebServerEvents_PostEventHandler Post;
		public virtual extern event _IWebServerEvents_PutEventHandler Put;
		public virtual extern event _IWebServerEvents_RequestEventHandler Request;
		public virtual extern event _IWebServerEvents_SessionInitEventHandler SessionInit;
		public virtual extern event _IWebServerEvents_SessionEndEventHandler SessionEnd;
		public virtual extern event _IWebServerEvents_AuthenticateEventHandler Authenticate;
	}

	/// <summary>
	/// Event interface of the web server coclass; each add and remove goes through the event
	/// provider, which advises a sink on the component's connection point.
	/// </summary>
	[ComEventInterface(typeof(_IWebServerEvents), typeof(_IWebServerEvents_EventProvider))]
	[TypeLibType(TypeLibTypeFlags.FHidden)]
	[ComVisible(false)]
	public interface _IWebServerEvents_Event
	{
		/// <summary>
		/// ComVisible(false) keeps this interface out of what COM sees, and FHidden hides it in
		/// type library browsers; it serves only as the managed event contract that WebServerClass
		/// and the provider both follow, name for name and delegate for delegate.
		/// </summary>
		event _IWebServerEvents_ErrorEventHandler Error;
		event _IWebServerEvents_HeadEventHandler Head;
		event _IWebServerEvents_GetEventHandler Get;
		event _IWebServerEvents_PostEventHandler Post;
		event _IWebServerEvents_PutEventHandler Put;
		event _IWebServerEvents_RequestEventHandler Request;
		event _IWebServerEvents_SessionInitEventHandler SessionInit;
		event _IWebServerEvents_SessionEndEventHandler SessionEnd;
		event _IWebServerEvents_AuthenticateEventHandler Authenticate;
	}

	/// <summary>
	/// Response members the handlers set. Body is a VARIANT: a string or a DartStream.
	/// </summary>
	public partial interface IResponse
	{
		[DispId(1)] bool Delay { get; set; }
		/// <summary>
		/// The status is an enum, so it crosses as its underlying integer; a value outside the
		/// named constants still passes unchecked.
		/// </summary>
		[DispId(2)] HttpStatusConstants Status { get; set; }
		/// <summary>
		/// UnmanagedType.Struct makes Body a VARIANT whose type follows the value at run time: a
		/// string goes as a BSTR and an object as an interface pointer. A reader gets back a plain
		/// object and must test its type before using it.
		/// </summary>
		[DispId(3)] object Body { [return: MarshalAs(UnmanagedType.Struct)] get; [param: MarshalAs(UnmanagedType.Struct)] set; }
		/// <summary>
		/// Header and Cookies have getters only, so response headers and cookies are changed
		/// through the collections they return.
		/// </summary>
		[DispId(4)] HttpHeaderFields Header { [return: MarshalAs(UnmanagedType.Interface)] get; }
		[DispId(5)] Cookies Cookies { [return: MarshalAs(UnmanagedType.Interface)] get; }
	}

	public partial class ResponseClass
	{
		[DispId(1)] public virtual extern bool Delay { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(2)] public virtual extern HttpStatusConstants Status { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(3)] public virtual extern object Body { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
		[DispId(4)] public virtual extern HttpHeaderFields Header { [MethodImpl(MethodImplOptions.InternalCall)] get; }
		[DispId(5)] public virtual extern Cookies Cookies { [MethodImpl(MethodImplOptions.InternalCall)] get; }
	}

	/// <summary>
	/// Request Object: the path asked for, its variables (query string and form body), header
	/// fields and cookies.
	/// </summary>
	[ComImport, Guid("E0E04092-A0F5-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IRequest
	{
		/// <summary>
		/// IRequest is ComImport with no InterfaceType attribute, so the runtime treats it as dual
		/// and takes its vtable slots from declaration order; reordering these four members makes
		/// typed calls land on the wrong slot.
		/// </summary>
		[DispId(1)] string FileName { [return: MarshalAs(UnmanagedType.BStr)] get; }
		[DispId(2)] HttpVariables Variables { [return: MarshalAs(UnmanagedType.Interface)] get; }
		[DispId(3)] HttpHeaderFields Header { [return: MarshalAs(UnmanagedType.Interface)] get; }
		[DispId(4)] Cookies Cookies { [return: MarshalAs(UnmanagedType.Interface)] get; }
	}

	/// <summary>
	/// Request has the same Guid as IRequest and adds no members, so a cast to either one asks the
	/// component for the same interface id and exposes the same four properties.
	/// </summary>
	[ComImport, Guid("E0E04092-A0F5-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface Request : IRequest
	{
	}

	/// <summary>
	/// Session Object; IdleTime is the seconds since the session was last used.
	/// </summary>
	[ComImport, Guid("E0E04093-A0F5-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ISession
	{
		[DispId(1)] int IdleTime { get; set; }
	}

	/// <summary>
	/// Session mirrors ISession in the same way, with the same Guid and no members of its own.
	/// </summary>
	[ComImport, Guid("E0E04093-A0F5-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface Session : ISession
	{
	}

	/// <summary>
	/// A cookie sent by the browser or to be placed on it.
	/// </summary>
	[ComImport, Guid("01512C51-A0E9-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ICookie
	{
		[DispId(1)] string Name { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(2)] string Value { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		/// <summary>
		/// DateTime crosses as a COM DATE, which holds no time zone, so the Kind of a DateTime
		/// assigned here is lost on the way.
		/// </summary>
		[DispId(3)] DateTime Expires { get; set; }
	}

	[ComImport, Guid("01512C51-A0E9-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface Cookie : ICookie
	{
	}

	public partial interface ICookies
	{
		[DispId(1)]
		int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
	}

	/// <summary>
	/// DefaultMember("Item") names Item as the default member that reflection and late-bound
	/// callers use when they index a Cookies object without naming a member.
	/// </summary>
	[ComImport, Guid("01512C53-A0E9-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), DefaultMember("Item")]
	public interface Cookies : ICookies
	{
	}

	public partial class CookiesClass
	{
		[DispId(1)] public virtual extern int Count { [MethodImpl(MethodImplOptions.InternalCall)] get; }
	}

	/// <summary>
	/// One request variable, already URL-decoded.
	/// </summary>
	[ComImport, Guid("01512C4E-A0E9-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface IHttpVariable
	{
		/// <summary>
		/// Name and Value are both settable BSTRs, so a handler can rewrite a variable in place,
		/// and the component sees the change through the same object.
		/// </summary>
		[DispId(1)] string Name { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
		[DispId(2)] string Value { [return: MarshalAs(UnmanagedType.BStr)] get; [param: MarshalAs(UnmanagedType.BStr)] set; }
	}

	[ComImport, Guid("01512C4E-A0E9-11D3-9114-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface HttpVariable : IHttpVariable
	{
	}

	/// <summary>
	/// A certificate the server presents or a client sent.
	/// </summary>
	[ComImport, Guid("93D50102-C927-11D3-912C-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface ICertificate
	{
	}

	/// <summary>
	/// Certificate is the type IWebServer.Certificate takes and returns, and it carries the same
	/// Guid as ICertificate.
	/// </summary>
	[ComImport, Guid("93D50102-C927-11D3-912C-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
	public interface Certificate : ICertificate
	{
	}

	/// <summary>
	/// Because of CoClass, C# code can write new CertificateStore(), and the runtime creates a
	/// CertificateStoreClass and returns it through this interface.
	/// </summary>
	[ComImport, Guid("93D50103-C927-11D3-912C-00105A17B608"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), CoClass(typeof(CertificateStoreClass))]
	public interface CertificateStore : ICertificateStore
	{
	}

	/// <summary>
	/// The events of _IWebServerEvents_Event, each handed to the provider's add_ and remove_
	/// method of the same name.
	/// </summary>
	internal sealed partial class _IWebServerEvents_EventProvider
	{
		/// <summary>
		/// These implementations are explicit, so the events can be reached on the provider only
		/// through an _IWebServerEvents_Event reference, which is the one the runtime uses when
		/// WebServerClass events are subscribed.
		/// </summary>
		event _IWebServerEvents_ErrorEventHandler _IWebServerEvents_Event.Error { add { add_Error(value); } remove { remove_Error(value); } }
		event _IWebServerEvents_HeadEventHandler _IWebServerEvents_Event.Head { add { add_Head(value); } remove { remove_Head(value); } }
		event _IWebServerEvents_GetEventHandler _IWebServerEvents_Event.Get { add { add_Get(value); } remove { remove_Get(value); } }
		event _IWebServerEvents_PostEventHandler _IWebServerEvents_Event.Post { add { add_Post(value); } remove { remove_Post(value); } }
		event _IWebServerEvents_PutEventHandler _IWebServerEvents_Event.Put { add { add_Put(value); } remove { remove_Put(value); } }
		event _IWebServerEvents_RequestEventHandler _IWebServerEvents_Event.Request { add { add_Request(value); } remove { remove_Request(value); } }
		event _IWebServerEvents_SessionInitEventHandler _IWebServerEvents_Event.SessionInit { add { add_SessionInit(value); } remove { remove_SessionInit(value); } }
		event _IWebServerEvents_SessionEndEventHandler _IWebServerEvents_Event.SessionEnd { add { add_SessionEnd(value); } remove { remove_SessionEnd(value); } }
		event _IWebServerEvents_AuthenticateEventHandler _IWebServerEvents_Event.Authenticate { add { add_Authenticate(value); } remove { remove_Authenticate(value); } }
	}
}
