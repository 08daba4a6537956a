// Stand-in for the DartCertificate ActiveX control library (the certificate-list control and its
// interop types), which cannot be had on this machine. CertificateListReplacement does the list's
// work over System.Security.Cryptography.X509Certificates: it lists the certificates of a store
// (StoreLocation and StoreName), filters them by KeyUsageSelect, adds certificate files with Load,
// finds by name, issuer and serial number, and raises the control's events on its sink.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;

namespace DartCertificate
{
	public enum StoreLocationConstants { locationLocalMachine = 0, locationCurrentUser = 1, locationRemote = 2 }
	public enum AppearanceConstants { ccFlat = 0, cc3D = 1 }
	public enum BorderStyleConstants { ccNone = 0, ccFixedSingle = 1 }

	[Flags]
	public enum KeyUsageConstants
	{
		usageAll = -1, usageNone = 0, usageCrlSign = 1, usageOfflineCrlSign = 2, usageCertSign = 4, usageKeyAgreement = 8,
		usageDataEncipherment = 0x10, usageKeyEncipherment = 0x20, usageNonRepudiation = 0x40, usageDigitalSignature = 0x80,
		usageServerAuthentication = 0x100, usageClientAuthentication = 0x200, usageCodeSigning = 0x400, usageEmailProtection = 0x800
	}

	/// <summary>One certificate of the list.</summary>
	public interface Certificate
	{
		string Name { get; }
		string IssuedBy { get; }
		string SerialNumber { get; }
		KeyUsageConstants KeyUsage { get; }
	}

	public interface Certificates : IEnumerable
	{
		int Count { get; }
		Certificate this[int index] { get; }
	}

	[ComVisible(true), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
	public interface _ICertificateListEvents
	{
		void Click();
		void DblClick();
		void RightClick();
		void KeyDown(short keyCode, short shift);
	}

	public interface ICertificateList
	{
		Certificates Certificates { get; }
		StoreLocationConstants StoreLocation { get; set; }
		string StoreName { get; set; }
		int SelectedIndex { get; set; }
		uint BackColor { get; set; }
		uint ForeColor { get; set; }
		uint hWnd { get; }
		bool GridLines { get; set; }
		bool HideColumnHeaders { get; set; }
		bool HotTracking { get; set; }
		KeyUsageConstants KeyUsageSelect { set; }
		AppearanceConstants Appearance { get; set; }
		BorderStyleConstants BorderStyle { get; set; }
		bool Enabled { get; set; }
		stdole.IFontDisp Font { get; set; }
		void Refresh();
		void Find(string name, StoreLocationConstants location, string issuedBy, string serialNumber, ref Certificate value);
		void Load(string certFileName, string password);
	}

	public class X509Entry : Certificate
	{
		internal readonly X509Certificate2 Cert;
		internal X509Entry(X509Certificate2 cert) { Cert = cert; }

		public string Name { get { return Cert.GetNameInfo(X509NameType.SimpleName, false); } }
		public string IssuedBy { get { return Cert.GetNameInfo(X509NameType.SimpleName, true); } }
		public string SerialNumber { get { return Cert.SerialNumber; } }

		/// <summary>The key usage and enhanced key usage extensions, as the control's flags.</summary>
		public KeyUsageConstants KeyUsage
		{
			get
			{
				KeyUsageConstants u = KeyUsageConstants.usageNone;
				bool any = false;
				foreach (X509Extension e in Cert.Extensions)
				{
					X509KeyUsageExtension ku = e as X509KeyUsageExtension;
					if (ku != null)
					{
						any = true;
						u |= (KeyUsageConstants)((int)ku.KeyUsages & 0xFC);
						if ((ku.KeyUsages & X509KeyUsageFlags.CrlSign) != 0) u |= KeyUsageConstants.usageCrlSign | KeyUsageConstants.usageOfflineCrlSign;
					}
					X509EnhancedKeyUsageExtension eku = e as X509EnhancedKeyUsageExtension;
					if (eku != null)
					{
						any = true;
						foreach (System.Security.Cryptography.Oid o in eku.EnhancedKeyUsages)
						{
							if (o.Value == "1.3.6.1.5.5.7.3.1") u |= KeyUsageConstants.usageServerAuthentication;
							if (o.Value == "1.3.6.1.5.5.7.3.2") u |= KeyUsageConstants.usageClientAuthentication;
							if (o.Value == "1.3.6.1.5.5.7.3.3") u |= KeyUsageConstants.usageCodeSigning;
							if (o.Value == "1.3.6.1.5.5.7.3.4") u |= KeyUsageConstants.usageEmailProtection;
						}
					}
				}
				return any ? u : KeyUsageConstants.usageAll;
			}
		}
	}

	public class X509Entries : Certificates
	{
		private readonly List<Certificate> items;
		internal X509Entries(IEnumerable<Certificate> items) { this.items = items.ToList(); }
		public int Count { get { return items.Count; } }
		public Certificate this[int index] { get { return items[index]; } }
		public IEnumerator GetEnumerator() { return items.GetEnumerator(); }
	}

	/// <summary>The certificate list's working replacement.</summary>
	public class CertificateListReplacement : ICertificateList
	{
		public _ICertificateListEvents Sink;
		private readonly List<X509Certificate2> loaded = new List<X509Certificate2>();
		private KeyUsageConstants usage = KeyUsageConstants.usageAll;
		private int selected = -1;

		public CertificateListReplacement() { StoreName = "MY"; StoreLocation = StoreLocationConstants.locationCurrentUser; Enabled = true; }

		public StoreLocationConstants StoreLocation { get; set; }
		public string StoreName { get; set; }
		public uint BackColor { get; set; }
		public uint ForeColor { get; set; }
		/// <summary>
		/// hWnd is always 0 in this stub, unlike the hosted control, whose hWnd is the handle of
		/// its list window.
		/// </summary>
		public uint hWnd { get { return 0; } }
		public bool GridLines { get; set; }
		public bool HideColumnHeaders { get; set; }
		public bool HotTracking { get; set; }
		public AppearanceConstants Appearance { get; set; }
		public BorderStyleConstants BorderStyle { get; set; }
		public bool Enabled { get; set; }
		public stdole.IFontDisp Font { get; set; }

		/// <summary>Only certificates allowing every flag of the value are listed.</summary>
		public KeyUsageConstants KeyUsageSelect { set { usage = value; selected = -1; } }

		/// <summary>The store's certificates and those loaded from files, filtered by KeyUsageSelect.</summary>
		public Certificates Certificates
		{
			get
			{
				List<X509Certificate2> all = new List<X509Certificate2>();
				X509Store store = new X509Store(StoreName, StoreLocation == StoreLocationConstants.locationLocalMachine ? System.Security.Cryptography.X509Certificates.StoreLocation.LocalMachine : System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser);
				try
				{
					store.Open(OpenFlags.ReadOnly | OpenFlags.OpenExistingOnly);
					all.AddRange(store.Certificates.Cast<X509Certificate2>());
				}
				catch (System.Security.Cryptography.CryptographicException) { }
				finally { store.Close(); }
				all.AddRange(loaded);
				return new X509Entries(all.Select(c => (Certificate)new X509Entry(c))
					.Where(c => usage == KeyUsageConstants.usageAll || c.KeyUsage == KeyUsageConstants.usageAll || (c.KeyUsage & usage) == usage));
			}
		}

		public int SelectedIndex
		{
			get { return selected; }
			set
			{
				if (value < -1 || value >= Certificates.Count) throw new ArgumentOutOfRangeException("value");
				selected = value;
				if (Sink != null) Sink.Click();
			}
		}

		public void Refresh() { selected = -1; }

		/// <summary>The first listed certificate whose non-empty arguments all match, else null.</summary>
		public void Find(string name, StoreLocationConstants location, string issuedBy, string serialNumber, ref Certificate value)
		{
			StoreLocationConstants at = StoreLocation;
			StoreLocation = location;
			try
			{
				value = Certificates.Cast<Certificate>().FirstOrDefault(c =>
					(string.IsNullOrEmpty(name) || string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) &&
					(string.IsNullOrEmpty(issuedBy) || string.Equals(c.IssuedBy, issuedBy, StringComparison.OrdinalIgnoreCase)) &&
					(string.IsNullOrEmpty(serialNumber) || string.Equals(c.SerialNumber, serialNumber, StringComparison.OrdinalIgnoreCase)));
			}
			finally { StoreLocation = at; }
		}

		/// <summary>Adds the certificates of a file (DER, PEM or PFX with its password) to the list.</summary>
		public void Load(string certFileName, string password)
		{
			X509Certificate2Collection c = new X509Certificate2Collection();
			c.Import(certFileName, password, X509KeyStorageFlags.DefaultKeySet);
			loaded.AddRange(c.Cast<X509Certificate2>());
		}
	}
}
