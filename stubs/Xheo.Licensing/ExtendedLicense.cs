// Stand-in for the licence type of the outside Xheo.Licensing assembly. ExtendedLicenseProvider
// never grants one; an instance answers as an unpaid licence does.
using System.ComponentModel;

namespace Xheo.Licensing
{
	/// <summary>
	/// A licence granted by ExtendedLicenseProvider.
	/// </summary>
	public class ExtendedLicense : License
	{
		#region Properties

		/// <summary>
		/// The licence key: none.
		/// </summary>
		public override string LicenseKey
		{
			get { return null; }
		}

		/// <summary>
		/// Whether the licence is a trial: always true, no purchased licence exists here.
		/// </summary>
		public bool IsTrial
		{
			get { return true; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Releases the licence; it holds nothing.
		/// </summary>
		public override void Dispose()
		{
		}

		#endregion
	}
}
