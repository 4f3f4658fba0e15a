using System.Resources;
using System.ComponentModel;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// This class is used internally by Nevron Diagram for Layout class members 
	/// resource identification. It is not recommended to use this class directly.
	/// </summary>
	public sealed class NDLR
	{
		/// <summary>
		/// This class is not intended to be used directly, but rather via metadata.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public NDLR()
		{
		}

		/// <summary>
		/// These strings name undo transactions; they are static fields, not constants, so they can
		/// be replaced at run time.
		/// </summary>
		public static string TransactionTreeLayout = "Tree layout";
		public static string TransactionTableLayout = "Table layout";
		public static string TransactionForceDirectedLayout = "Force directed layout";
	}
}
