// Stand-in for the DeployLX.Licensing.v3 licence library, which cannot be had on this machine.
// It holds only the members the program calls, and it never grants a licence: Validate and
// GetLicense always refuse (return null), whatever file, key or request they are given.
using System;
using System.ComponentModel;

namespace DeployLX.Licensing.v3
{
	public class SecureLicense : License
	{
		public bool IsTrial { get { return true; } }
		public override string LicenseKey { get { return null; } }
		public override void Dispose() { }
	}

	public class LicenseFile
	{
		public string FileName { get; private set; }
		public void Load(string fileName) { FileName = fileName; }
	}

	public class LicenseValidationRequestInfo
	{
		public LicenseFile LicenseFile { get; set; }
	}

	public class SecureLicenseManager : LicenseProvider
	{
		/// <summary>Always refuses: no licence is returned.</summary>
		public static SecureLicense Validate(object instance, Type type, LicenseValidationRequestInfo info)
		{
			return null;
		}

		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return null;
		}
	}
}
