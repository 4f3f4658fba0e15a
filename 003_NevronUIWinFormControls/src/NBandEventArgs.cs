using System;

namespace Nevron.UI.WinForm.Controls
{
	/// <summary>
	/// Represents the method that handles the BandExpanded event of an NPanelBar.
	/// </summary>
	public delegate void NBandEventHandler(object sender, NBandEventArgs e);

	/// <summary>
	/// Represents the method that handles the BandExpanding event of an NPanelBar.
	/// </summary>
	public delegate void NBandCancelEventHandler(object sender, NBandCancelEventArgs e);

	/// <summary>
	/// Data of the events an NPanelBar raises for one of its bands.
	/// </summary>
	public class NBandEventArgs : EventArgs
	{
		/// <summary>
		/// Creates the data for the band.
		/// </summary>
		public NBandEventArgs(NBand band)
		{
			m_Band = band;
		}
		/// <summary>
		/// Gets the band.
		/// </summary>
		public NBand Band
		{
			get { return m_Band; }
		}
		internal NBand m_Band;
	}

	/// <summary>
	/// Data of the BandExpanding event; a handler may cancel the expansion.
	/// </summary>
	public class NBandCancelEventArgs : NBandEventArgs
	{
		/// <summary>
		/// Creates the data for the band.
		/// </summary>
		public NBandCancelEventArgs(NBand band) : base(band)
		{
		}
		/// <summary>
		/// Gets or sets whether the band stays as it is.
		/// </summary>
		public bool Cancel
		{
			get { return m_bCanceled; }
			set { m_bCanceled = value; }
		}
		internal bool m_bCanceled;
	}
}
