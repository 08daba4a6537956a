// Stand-in part of AxCertificateList for machines where AxHost cannot host the certificate-list
// ActiveX control (Mono: AxHost.CreateHandle throws NotSupportedException). It creates the
// control's working replacement (DartCertificate.CertificateListReplacement), hands it the event
// multicaster as its sink and sets ocx; no connection point cookie is made.
using System;
using DartCertificate;

namespace AxDartCertificate
{
	public partial class AxCertificateList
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
					CertificateListReplacement list = new CertificateListReplacement();
					eventMulticaster = new AxCertificateListEventMulticaster(this);
					list.Sink = eventMulticaster;
					ocx = list;
				}
			}
		}
	}
}
