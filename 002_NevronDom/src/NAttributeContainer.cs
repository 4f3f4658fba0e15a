using System;
using Nevron.Utility;

namespace Nevron.Dom
{
	#region NAttributeContainer
	/// <summary>
	/// Provides various utilities for the INAttributeContainer.
	/// </summary>
	public sealed class NAttributeContainer
	{
		/// <summary>
		/// Sets a given an attribute value to a given INAttributeContainer
		/// </summary>
		/// <param name="attributeContainer">Attribute container.</param>
		/// <param name="attributeName">Attribute name.</param>
		/// <param name="attributeValue">Attribute value.</param>
		public static void SetAttributeByName( INAttributeContainer attributeContainer, string attributeName, INAttribute attributeValue )
		{
			// The value computed here is not used; the lookup uses the full attribute name and
			// the replacement uses its last part.
			string name = NAttributeContainer.GetAttributeNameWithoutLast( attributeName );
			INAttribute attribute = attributeContainer.GetAttributeByName( attributeName );
			if ( attribute != null )
			{
				INAttributeContainer container = attribute.AttributeContainer;
				NReflector.ReplacePropertyValue( container, attributeName.Substring( attributeName.LastIndexOf( "." ) + 1 ), attributeValue );
			}
		}

		/// <summary>
		/// Finds an attribute by its name.
		/// </summary>
		/// <param name="attributeName">The name of the attribute.</param>
		/// <param name="attributes">The attributes to search.</param>
		public static INAttribute FindAttributeByName( string attributeName, NAttributeList attributes )
		{
			// A null or empty name returns null instead of throwing, unlike the name helpers
			// below.
			if ( attributeName == null || attributeName == "" )
				return null;
			if ( attributes == null || attributes.Count == 0 )
				return null;

			INAttribute attribute = null;

			// Try to search top-down
			int separatorIndex = attributeName.IndexOf( "." );

			// If we have no separators, then just search directly among the attributes
			if ( separatorIndex == -1 )
			{
				for ( int i = 0; i < attributes.Count; i++ )
				{
					attribute = attributes[i];
					if ( attribute != null && attribute.AttributeName == attributeName )
						return attribute;
				}
				return null;
			}

			// Otherwise, if we have a sep., then just find the attribute container in the top level
			string firstAttributeName = attributeName.Substring( 0, separatorIndex );
			INAttribute firstAttribute = null;
			for ( int i = 0; i < attributes.Count; i++ )
			{
				attribute = attributes[i];
				if ( attribute != null && attribute.AttributeName == firstAttributeName )
				{
					firstAttribute = attribute;
					break;
				}
			}

			// We don't have such an attribute
			INAttributeContainer attributeContainer = firstAttribute as INAttributeContainer;
			// The path ends here if the first segment is missing or is not itself an attribute
			// container.
			if ( attributeContainer == null )
				return null;

			// Recursively find the attribute within the container
			return attributeContainer.GetAttributeByName( attributeName.Substring( separatorIndex + 1 ) );
		}

		/// <summary>
		/// Returns an attribute name without its last part.
		/// </summary>
		/// <param name="attributeName">Attribute name.</param>
		public static string GetAttributeNameWithoutLast( string attributeName )
		{
			if ( attributeName == null )
				throw new ArgumentNullException( "attributeName" );
			if ( attributeName.Length == 0 )
				throw new ArgumentException( "The attribute name cannot be with zero length", "attributeName" );

			// Search for the last part of the attribute name
			int nSeparatorIndex = attributeName.LastIndexOf( "." );

			// If we have a separator, return the sub-string before it
			if ( nSeparatorIndex != -1 )
				attributeName = attributeName.Substring( 0, nSeparatorIndex );

			return attributeName;
		}

		/// <summary>
		/// Returns the first part of an attribute name if there is a separator.
		/// </summary>
		/// <param name="attributeName">Attribute name.</param>
		public static string GetFirstAttributeName( string attributeName )
		{
			if ( attributeName == null )
				throw new ArgumentNullException( "attributeName" );
			if ( attributeName.Length == 0 )
				throw new ArgumentException( "The attribute name cannot be with zero length", "attributeName" );

			// Search for index of the first separator
			int nSeparatorIndex = attributeName.IndexOf( "." );

			// If we have a separator, return the sub-string before it
			if ( nSeparatorIndex != -1 )
				attributeName = attributeName.Substring( 0, nSeparatorIndex );

			return attributeName;
		}

	}
	#endregion
}
