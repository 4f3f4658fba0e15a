using System;
using System.ComponentModel;
using Nevron.Utility;

namespace Nevron.Dom 
{
	#region NAttributeTree
	/// <summary>
	/// Contains helper tree methods for the attributes.
	/// </summary>
	public sealed class NAttributeTree
	{
		#region Constructors

		/// <summary>
		/// Constructor
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public NAttributeTree()
		{
		}

		/// <summary>
		/// Getting the root container of the specified attribute
		/// </summary>
		/// <param name="attribute">The attribute whose container we are looking for</param>
		/// <returns>The root container of the specified attribute</returns>
		public static INAttributeContainer RootContainer(INAttribute attribute)
		{
			// Walks up through containers that are themselves attributes and returns the outermost
			// container reached. Recursion depth equals the nesting depth of attribute containers.
			if (attribute == null)
				throw new ArgumentNullException("attribute");

			// this is the result - starts with the attribute container
			INAttributeContainer result = attribute.AttributeContainer;
			// An attribute that has not been placed in any container has no root, so null is
			// returned.
			if (result == null)
				return null;
			
			// Check if we can calculate the root on this container
			INAttribute resultAsAttribute = result as INAttribute;
			// A container that is not itself an attribute cannot be climbed further, so it is the
			// root.
			if (resultAsAttribute == null)
				return result;

			// Calculate the root container of the attribute container's attribute
			INAttributeContainer root = RootContainer(resultAsAttribute);
			// A null from the recursive call means the outer attribute is not in any container, so
			// the current container is the topmost one found.
			if (root == null)
				return result;

			return root;
		}
		#endregion
		#region Methods

        /// <summary>
		/// True if the specified full attribute is a descendant attribute
		/// </summary>
		/// <param name="fullAttributeName">Full Attribute Name returned by the INAttributeContainer.GetAttributeName</param>
		/// <returns></returns>
		public static bool IsDescendantAttribute(string fullAttributeName)
		{
			if (fullAttributeName == null)
				throw new ArgumentNullException("fullAttributeName");
			if (fullAttributeName.Length <= 0)
				throw new ArgumentException("The full attribute name cannot be with zero length", "fullAttributeName");

            // Any dot marks a nested name. For example "Fill.Color" gives true and "Fill" gives
            // false.
            return fullAttributeName.IndexOf(".") != -1;
		}

        /// <summary>
        /// Accumulates the immediate child attributes of the specified container
        /// </summary>
        /// <param name="container"></param>
        /// <param name="filter"></param>
        /// <param name="list"></param>
        public static void AccumulateChildAttributes(INAttributeContainer container, INFilter filter, NAttributeList list)
		{
			// With no filter, every attribute of the container is copied in one call. Nothing is
			// checked for null here, so container and list must be non-null.
			if (filter == null)
			{
				list.AddRange(container.Attributes);
			}
			else
			{ 
				NAttributeList attributes = container.Attributes;
				INAttribute attribute;
				int count = attributes.Count;

				for (int i = 0; i < count; i++)
				{
					attribute = attributes[i];

					if (filter.Filter(attribute))
						list.Add(attribute);
				}
			}
		}

		/// <summary>
		/// Accumulates the descendents of the specified container out to the specified depth
		/// </summary>
		/// <param name="container"></param>
		/// <param name="filter"></param>
		/// <param name="depth">-1 unlimited depth, 0 no children, 1 children, 2 children and children of children ... </param>
		/// <param name="list"></param>
        public static void AccumulateDescendantAttributes(INAttributeContainer container, INFilter filter, int depth, NAttributeList list)
		{
			// no children requested
			if (depth == 0)
				return;

			// leaf case
			if (depth == 1)
			{
				// Depth 1 adds only the immediate attributes, as the parameter description states.
				AccumulateChildAttributes(container, filter, list);
				return;
			}

            // if not unlimited depth, decrease by 1 for this recursion
            if (depth != -1)
                depth--;

			// add all having condition within filter
			NAttributeList attributes = container.Attributes;
			// The count is read once before the loop. Attributes added to the container during the
			// walk are therefore not visited.
			INAttribute attribute;
			int count = attributes.Count;

			INAttributeContainer attributeAsContainer;

			for (int i = 0; i < count; i++)
			{
				attribute = attributes[i];

				// if no filter then add all
				if (filter == null || filter.Filter(attribute))
					list.Add(attribute);

                // add all children's children having condition
                attributeAsContainer = attribute as INAttributeContainer;
                // Nested containers are searched even when the filter rejected their own
                // attribute. Depth -1 stays -1, so the recursion only ends at leaves.
                if (attributeAsContainer != null)
                    AccumulateDescendantAttributes(attributeAsContainer, filter, depth, list);
			}
		}

		#endregion
	}
	#endregion
}
