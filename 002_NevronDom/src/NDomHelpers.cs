using System;
using System.Collections;
using System.ComponentModel;
using Nevron.Utility;
using System.Windows.Forms;

namespace Nevron.Dom 
{
	#region NDomHelpers
	/// <summary>
	/// Contains various helper methods and properties
	/// </summary>
	public class NDomHelpers
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		public NDomHelpers()
		{
		}
		#endregion

		#region Methods

		/// <summary>
		/// Replaces a foreign unique id with local one based on the specified uid and map of unique ids
		/// </summary>
		/// <param name="uid"></param>
		/// <param name="mapUIds"></param>
		/// <param name="makeNotFoundEmpty"></param>
		/// <returns></returns>
		[EditorBrowsable(EditorBrowsableState.Never)]
        public static Guid ReplaceForeignUniqueId(
            Guid uid, 
            Hashtable mapUIds, 
            bool makeNotFoundEmpty)
		{
			// check if we have the uid there
			if (mapUIds.ContainsKey (uid))
				return (Guid)mapUIds[uid];
				
			// return the id depending on the not found instructions
			if (makeNotFoundEmpty)
				return Guid.Empty;
			
			// return id
			return uid;
		}
		
		/// <summary>
		/// Returns the text to display for a node.
		/// </summary>
		/// <param name="node"></param>
		/// <returns></returns>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public static string GetNodeText(INNode node)
		{
            // Named nodes show their own name. Other nodes fall back to a name built from their
            // runtime type.
            INNamed namedNode = node as INNamed;

			if (namedNode != null)
				return namedNode.Name;

            // Passing a null node fails here with a NullReferenceException rather than an
            // ArgumentNullException.
            return NTypeHelpers.TypeNameToName(node.GetType().ToString(), false, false);
		}
		
		#endregion
	}
	#endregion
}
