/*
 * Declares the dispatch-only COM event interface a web server component raises. Each event is a
 * method with its own DispId, so late-bound callers reach it by number rather than by name.
 * Handlers get the Session, Request and Response for HEAD, GET, POST and PUT. A separate Request
 * method also carries the HTTP method as a string. SessionInit and SessionEnd mark a session's
 * lifetime. Authenticate reports its verdict on a remote certificate through a by-reference flag.
 */
using System;
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComImport]
	[Guid("E0E04099-A0F5-11D3-9114-00105A17B608")]
	[TypeLibType(TypeLibTypeFlags.FDispatchable)]
	[InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _IWebServerEvents
	{
		[DispId(1)]
		void Error([MarshalAs(UnmanagedType.Interface)] Session Session, ErrorConstants Number, [MarshalAs(UnmanagedType.BStr)] string Description);

		[DispId(2)]
		void Head([MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);

		[DispId(3)]
		void Get([MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);

		[DispId(4)]
		void Post([MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);

		[DispId(5)]
		void Put([MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);

		[DispId(6)]
		void Request([MarshalAs(UnmanagedType.BStr)] string Method, [MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);

		[DispId(7)]
		void SessionInit([MarshalAs(UnmanagedType.Interface)] Session Session);

		[DispId(8)]
		void SessionEnd([MarshalAs(UnmanagedType.Interface)] Session Session);

		/// <summary>
		/// PreserveSig keeps this signature exactly as declared, so no HRESULT is translated into
		/// an exception.
		/// </summary>
		[PreserveSig]
		[DispId(9)]
		void Authenticate([MarshalAs(UnmanagedType.Interface)] Certificate RemoteCertificate, bool TrustedRoot, bool ValidDate, bool ValidSignature, ref bool Valid);
	}
}
