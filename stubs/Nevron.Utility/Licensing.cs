// Stand-in for the licence manager of the outside Nevron.Utility assembly. It keeps what it is
// given and refuses every request: no key is valid, no type may be instantiated through it.
using System;
using System.ComponentModel;

namespace Nevron.Utility
{
	#region PlatformType
	/// <summary>
	/// Platform a licence is requested for.
	/// </summary>
	public enum PlatformType
	{
		All,
		NetIndependent
	}
	#endregion

	#region EditionType
	/// <summary>
	/// Edition a licence is requested for.
	/// </summary>
	public enum EditionType
	{
		NonDistributable,
		Enterprise
	}
	#endregion

	#region NLicense
	/// <summary>
	/// A licence key.
	/// </summary>
	public class NLicense
	{
		/// <summary>
		/// Creates a licence holding the given key.
		/// </summary>
		public NLicense(string key)
		{
			m_Key = key;
		}

		private string m_Key;
	}
	#endregion

	#region NLicenseProduct
	/// <summary>
	/// A product whose types are licence-gated.
	/// </summary>
	public class NLicenseProduct
	{
		/// <summary>
		/// Checks that the type may be instantiated. No valid licence exists: always throws LicenseException.
		/// </summary>
		public void RequestTypeInstantiationPermission(Type type, PlatformType platform, EditionType edition)
		{
			throw new LicenseException(type);
		}
	}
	#endregion

	#region NLicenseManager
	/// <summary>
	/// Holds the licence and the licence-gated products.
	/// </summary>
	public class NLicenseManager
	{
		/// <summary>
		/// Gets the one shared instance.
		/// </summary>
		public static NLicenseManager Instance
		{
			get { return s_Instance; }
		}
		/// <summary>
		/// Gets the generic product.
		/// </summary>
		public NLicenseProduct GenericProduct
		{
			get { return m_GenericProduct; }
		}
		/// <summary>
		/// Gets the diagram product.
		/// </summary>
		public NLicenseProduct Diagram
		{
			get { return m_Diagram; }
		}
		/// <summary>
		/// Gets or sets whether the licence is locked.
		/// </summary>
		public bool LockLicense
		{
			get { return m_LockLicense; }
			set { m_LockLicense = value; }
		}
		/// <summary>
		/// Keeps the given licence. It grants nothing.
		/// </summary>
		public void SetLicense(NLicense license)
		{
			m_License = license;
		}

		private static readonly NLicenseManager s_Instance = new NLicenseManager();
		private NLicenseProduct m_GenericProduct = new NLicenseProduct();
		private NLicenseProduct m_Diagram = new NLicenseProduct();
		private NLicense m_License;
		private bool m_LockLicense;
	}
	#endregion
}
