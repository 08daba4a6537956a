// Stand-in part of AxWebServer for machines where AxHost cannot host the web-server ActiveX
// control (Mono: AxHost.CreateHandle throws NotSupportedException). It creates the control's
// managed replacement (TormeTor.ManagedWebServer), hands it the event multicaster as its sink and
// sets ocx; no connection point cookie is made.
using System;

namespace AxTormeTor
{
	public partial class AxWebServer
	{
		protected override void CreateHandle()
		{
			try
			{
				base.CreateHandle();
			}
			catch (NotSupportedException)
			{
				if (ocx == null)
				{
					TormeTor.ManagedWebServer server = new TormeTor.ManagedWebServer();
					eventMulticaster = new AxWebServerEventMulticaster(this);
					server.Sink = eventMulticaster;
					ocx = server;
				}
			}
		}

		/// <summary>The replacement has no window to hide.</summary>
		public new void Hide()
		{
			try { base.Hide(); } catch (Exception) { }
		}
	}
}
