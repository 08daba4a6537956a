// Puts an AxCertificateList on a form, loads the certificate file named on the command line and
// prints what the control lists and what Find returns for the first certificate listed.
using System;
using System.Windows.Forms;
using AxDartCertificate;
using DartCertificate;

static class Example
{
	[STAThread]
	static void Main(string[] args)
	{
		using (Form form = new Form())
		{
			AxCertificateList list = new AxCertificateList();
			form.Controls.Add(list);
			form.Show();
			list.StoreLocation = StoreLocationConstants.locationCurrentUser;
			list.StoreName = "MY";
			list.Load(args[0]);
			foreach (Certificate c in list.Certificates)
				Console.WriteLine("listed: " + c.Name + ", issued by " + c.IssuedBy + ", serial " + c.SerialNumber);
			Certificate first = list.Certificates[0], found = null;
			list.Find(first.Name, StoreLocationConstants.locationCurrentUser, first.IssuedBy, first.SerialNumber, ref found);
			Console.WriteLine("found: " + (found == null ? "nothing" : found.Name + " " + found.SerialNumber));
		}
	}
}
