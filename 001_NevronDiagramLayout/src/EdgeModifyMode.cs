using System.Drawing.Design;

using Nevron.Editors;
using Nevron.Diagram;
using Nevron.GraphicsCore;
using Nevron.Utility;
using Nevron.GraphicsCore.Design;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Constants that define the edge modification mode for the layout algorithms
	/// </summary>
	public enum EdgeModifyMode
	{
		/// <summary>
		/// Do not modify the edges during layout
		/// </summary>
		DoNotModify,
		
		/// <summary>
		/// Default anchor points will be resynchronized to match the shape connection style
		/// </summary>
		Reroute
	}
}
