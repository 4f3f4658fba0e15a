/*
 * Holds shared display strings for service names and history operation labels as public static
 * fields.
 */
using System.ComponentModel;

namespace Nevron.Dom 
{
	#region NFR
	public class NFR
	{
		#region Constructors / Destructor

		/// <summary>
		/// Constructors
		/// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public NFR()
        {
        }
        #endregion

        #region Services

        public static string ServiceNodeEventSink = "Node Event Sink Service";

        public static string ServiceElementHistory       = "Element History Service";
        public static string HistoryOperationInsertElement  = "Insert element";
        public static string HistoryOperationRemoveElement    = "Remove element";
        public static string HistoryOperationSetElementIndex  = "Set element index";
        public static string HistoryTransactionRemoveAllElements  = "Remove all elements";
        /// <summary>
        /// Filled through string.Format, so passing Width yields "Property Width change".
        /// </summary>
        public static string HistoryFormatElementPropertyChange   = "Property {0} change";
        /// <summary>
        /// The property name goes in {0} and the attribute name in {1}, so Color then Fill gives
        /// "Property Color of attribute Fill change".
        /// </summary>
        public static string HistoryFormatAttributePropertyChange = "Property {0} of attribute {1} change";
        #endregion
    }
    #endregion
}
