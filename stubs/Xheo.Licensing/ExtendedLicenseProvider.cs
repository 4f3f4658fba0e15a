// Stand-in for the licence provider of the outside Xheo.Licensing assembly. No licence can be
// had here: it grants nothing, so LicenseManager.Validate always fails.
using System;
using System.ComponentModel;

namespace Xheo.Licensing
{
	/// <summary>
	/// Licence provider named by LicenseProviderAttribute. It always refuses.
	/// </summary>
	public class ExtendedLicenseProvider : LicenseProvider
	{
		#region Overrides

		/// <summary>
		/// Grants no licence: throws LicenseException when allowExceptions is true, else returns null.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			if (allowExceptions)
				throw new LicenseException(type, instance);
			return null;
		}

		#endregion
	}
}
