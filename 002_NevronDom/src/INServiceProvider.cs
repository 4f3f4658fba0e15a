using System;
using Nevron.Utility;

namespace Nevron.Dom 
{	
	#region INServiceProvider
	/// <summary>
	/// A provider that looks services up by their type.
	/// </summary>
	public interface INServiceProvider : INReferenceProvider
	{        
		/// <summary>
		/// Returns the service with the specified type if any
		/// </summary>
		/// <param name="serviceType"></param>
		/// <returns></returns>			    
		INService GetServiceOfType(Type serviceType);
	}
	#endregion
}
