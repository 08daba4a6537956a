/*
 * Delegate matching the Authenticate event; the handler writes its certificate decision into Valid
 * by reference.
 */
using System.Runtime.InteropServices;

namespace TormeTor
{
	[ComVisible(false)]
	public delegate void _IWebServerEvents_AuthenticateEventHandler([MarshalAs(UnmanagedType.Interface)] Certificate RemoteCertificate, bool TrustedRoot, bool ValidDate, bool ValidSignature, ref bool Valid);
}
