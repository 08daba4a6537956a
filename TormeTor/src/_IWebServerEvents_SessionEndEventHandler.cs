/*
 * Delegate matching the SessionEnd event; it receives only the session that is ending.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_SessionEndEventHandler([MarshalAs(UnmanagedType.Interface)] Session Session);
}
