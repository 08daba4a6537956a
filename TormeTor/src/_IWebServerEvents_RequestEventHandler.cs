/*
 * Delegate matching the Request event, which passes the HTTP method name as a string ahead of the
 * session, request and response.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_RequestEventHandler([MarshalAs(UnmanagedType.BStr)] string Method, [MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);
}
