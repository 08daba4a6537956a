/*
 * Delegate matching the Error event, which passes the session, an error code and its description.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_ErrorEventHandler([MarshalAs(UnmanagedType.Interface)] Session Session, ErrorConstants Number, [MarshalAs(UnmanagedType.BStr)] string Description);
}
