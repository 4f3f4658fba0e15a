// Stand-in for the licence providers of the outside Nevron assemblies that part 003's controls
// name in their [LicenseProvider] attributes. Every provider refuses: GetLicense returns no
// licence, and throws LicenseException only where the caller allows exceptions.
using System;
using System.ComponentModel;

namespace Nevron.UI
{
	#region NLicenseProvider
	/// <summary>
	/// Refusing licence provider of the buttons, tab control and scroll bars.
	/// </summary>
	public class NLicenseProvider : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion

	#region NRefusingLicense
	/// <summary>
	/// The refusal shared by all providers of this stand-in.
	/// </summary>
	internal static class NRefusingLicense
	{
		/// <summary>
		/// Returns no licence; throws when exceptions are allowed.
		/// </summary>
		internal static License Refuse(Type type, object instance, bool allowExceptions)
		{
			if (allowExceptions)
				throw new LicenseException(type, instance, "No valid licence was found for " + (type == null ? "this type" : type.FullName) + ".");
			return null;
		}
	}
	#endregion
}

namespace Nevron.Utility
{
	#region NUILicenseProvider
	/// <summary>
	/// Refusing licence provider of the progress bar.
	/// </summary>
	public class NUILicenseProvider : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return Nevron.UI.NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion

	#region XLicenseProvider
	/// <summary>
	/// Refusing licence provider of the context menu.
	/// </summary>
	public class XLicenseProvider : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return Nevron.UI.NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion

	#region NTabStripLicenseProvider
	/// <summary>
	/// Refusing licence provider of the tab strip.
	/// </summary>
	public class NTabStripLicenseProvider : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return Nevron.UI.NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion

	#region l11IIIII
	/// <summary>
	/// Refusing licence provider of the command bars manager.
	/// </summary>
	public class l11IIIII : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return Nevron.UI.NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion
}

namespace Nevron.UI.WinForm.Design
{
	#region ControlLicenseProviderEx
	/// <summary>
	/// Refusing licence provider of the status bar.
	/// </summary>
	public class ControlLicenseProviderEx : LicenseProvider
	{
		/// <summary>
		/// Refuses every licence request.
		/// </summary>
		public override License GetLicense(LicenseContext context, Type type, object instance, bool allowExceptions)
		{
			return Nevron.UI.NRefusingLicense.Refuse(type, instance, allowExceptions);
		}
	}
	#endregion
}
