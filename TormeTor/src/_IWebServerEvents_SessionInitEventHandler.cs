/*
 * Delegate matching the SessionInit event; it receives only the newly started session.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_SessionInitEventHandler([MarshalAs(UnmanagedType.Interface)] Session Session);
}
