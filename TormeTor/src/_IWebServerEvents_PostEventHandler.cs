/*
 * Delegate matching the Post event; it passes session, request and response, and ComVisible(false)
 * hides it from COM.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_PostEventHandler([MarshalAs(UnmanagedType.Interface)] Session Session, [MarshalAs(UnmanagedType.Interface)] Request Request, [MarshalAs(UnmanagedType.Interface)] Response Response);
}
