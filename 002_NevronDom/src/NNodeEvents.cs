/*
 * Defines event argument classes for node changes and the delegates that carry them. Plain
 * notifications build on NNodeEventArgs, an EventArgs. Cancelable ones build on
 * NNodeCancelEventArgs, a CancelEventArgs. Along each chain a type adds a property or attribute
 * name, and the cancelable ones also carry the proposed new value. The payloads are public fields
 * that the constructors fill without null checks.
 */
using System;

namespace Nevron.Dom 
{
	#region NNodeEventArgs
	public class NNodeEventArgs : System.EventArgs
	{
		public NNodeEventArgs(INNode node)
		{
			Node = node;
		}
		
		public INNode Node;
	}
	#endregion

	#region NNodeCancelEventArgs
	/// <summary>
	/// C# allows only one base class, so this type cannot reuse NNodeEventArgs and declares its own
	/// Node field. The inherited Cancel flag starts false, and a handler sets it to true to veto
	/// the change.
	/// </summary>
	public class NNodeCancelEventArgs : System.ComponentModel.CancelEventArgs
	{
		public NNodeCancelEventArgs(INNode node)
		{
			Node = node;
		}
		
		public INNode Node; 
	}
	#endregion	

	#region NNodePropertyEventArgs
	public class NNodePropertyEventArgs : NNodeEventArgs
	{
		public NNodePropertyEventArgs(INNode node, string propertyName) : 
			base (node)
		{
			PropertyName = propertyName;
		}
		
		public string PropertyName;
	}
	#endregion

	#region NNodePropertyCancelEventArgs
	/// <summary>
	/// NewValue holds the value the property would receive, boxed for value types, so handlers can
	/// inspect it before setting Cancel.
	/// </summary>
	public class NNodePropertyCancelEventArgs : NNodeCancelEventArgs
	{
		public NNodePropertyCancelEventArgs(
			INNode node, 
			string propertyName,
			object newValue) : 
			base (node)
		{					
			PropertyName = propertyName;
			NewValue = newValue;
		}
		
		public string			PropertyName;
		public object			NewValue;
	}
	#endregion
	
	#region NChildNodeEventArgs
	/// <summary>
	/// base(node) stores the child in Node, while Parent holds a second, separate node.
	/// </summary>
	public class NChildNodeEventArgs : NNodeEventArgs
	{
		public NChildNodeEventArgs(
			INNode node, 
			INNode parent) : 
			base (node)
		{					
			Parent = parent;
		}
		
		public INNode Parent;
	}
	#endregion

	#region NNodeAttributeEventArgs
	public class NNodeAttributeEventArgs : NNodeEventArgs
	{
		public NNodeAttributeEventArgs(INNode node, string attributeName) : 
			base (node)	
		{
			AttributeName = attributeName;
		}
		
		public string AttributeName;
	}
	#endregion
	
	#region NNodeAttributeCancelEventArgs
	public class NNodeAttributeCancelEventArgs : NNodeCancelEventArgs
	{	
		public NNodeAttributeCancelEventArgs(INNode node, string attributeName) : 
			base (node)
		{
			AttributeName = attributeName;
		}
		
		public string	AttributeName;
	}
	#endregion

	#region NNodeAttributePropertyEventArgs
	public class NNodeAttributePropertyEventArgs : NNodeAttributeEventArgs
	{
		/// <summary>
		/// NNodeEventArgs sets Node, NNodeAttributeEventArgs then sets AttributeName, and this
		/// constructor sets PropertyName.
		/// </summary>
		public NNodeAttributePropertyEventArgs(INNode node, string attributeName, string propertyName) :
			base (node, attributeName)
		{		
			PropertyName = propertyName;
		}
				
		public string PropertyName;
	}
	#endregion
	
	#region NNodeAttributePropertyCancelEventArgs
	public class NNodeAttributePropertyCancelEventArgs : NNodeAttributeCancelEventArgs
	{
		public NNodeAttributePropertyCancelEventArgs(
			INNode node, 
			string attributeName, 
			string propertyName, 
			object newValue) :
			base (node, attributeName)
		{			
			PropertyName = propertyName;
			NewValue = newValue;
		}

		public string			PropertyName;
		public object			NewValue;
	}
	#endregion
	
	#region Events
	/// <summary>
	/// Each handler receives only the argument object, with no sender parameter, so the source node
	/// travels in Node.
	/// </summary>
	public delegate void NodeEventHandler(NNodeEventArgs args);	
	public delegate void NodeCancelEventHandler(NNodeCancelEventArgs args);
	public delegate void NodePropertyEventHandler(NNodePropertyEventArgs args);
	public delegate void NodePropertyCancelEventHandler(NNodePropertyCancelEventArgs args);
	public delegate void ChildNodeEventHandler(NChildNodeEventArgs args);
	public delegate void NodeAttributeEventHandler(NNodeAttributeEventArgs args);	
	public delegate void NodeAttributeCancelEventHandler(NNodeAttributeCancelEventArgs args);	
	public delegate void NodeAttributePropertyEventHandler(NNodeAttributePropertyEventArgs args);
	public delegate void NodeAttributePropertyCancelEventHandler(NNodeAttributePropertyCancelEventArgs args);
	#endregion
}
