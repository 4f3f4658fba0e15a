using System.Drawing.Design;

using Nevron.Diagram;
using Nevron.GraphicsCore;
using Nevron.Editors;
using Nevron.Dom;
using Nevron.Utility;
using Nevron.GraphicsCore.Design;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// Contract for a layout algorithm: the dialog and Layout both work on a node list, and
	/// GetLayoutFilter decides which of those nodes count. NLayoutForm enables its Apply button
	/// only when that filter matches at least one node.
	/// </summary>
	public interface INLayout
	{
		/// <summary>
		/// Shows a dialog that provides a simple UI for setting the properties of the layout algorithm
		/// and applies the layout on the specified nodes when the Ok button is clicked
		/// </summary>
		/// <param name="nodes">Determines the nodes that the layout will be applied on</param>
		/// <returns>true if the layout successfully completes, false otherwise</returns>
		bool ShowLayoutDialog(NNodeList nodes);

		/// <summary>
		/// Laysout the specified nodes
		/// </summary>
		/// <param name="nodes">Determines the nodes that the layout will be applied on</param>
		/// <returns>true if the layout successfully completes, false otherwise</returns>
		bool Layout(NNodeList nodes);

		/// <summary>
		/// Determine whether the layout can be applied using the specified filter
		/// </summary>
		/// <param name="nodes">Determines the nodes that the layout will be applied on</param>
		/// <returns>true if the layout can be applied, false otherwise</returns>
		bool CanLayout(NNodeList nodes);
		
		/// <summary>
		/// Gets a filter matching the nodes that should be considered during layout
		/// </summary>
		/// <returns>A filter matching the criteria for nodes on which the layout would be applied</returns>
		NFilter GetLayoutFilter();
	}
}
