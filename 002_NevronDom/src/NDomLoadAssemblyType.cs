/*
 * Declares an empty public class with only a parameterless constructor.
 */
namespace Nevron.Dom
{
	#region NDomLoadAssemblyType
	public class NDomLoadAssemblyType
	{		
		#region Constructors

        public NDomLoadAssemblyType()
        {
        }
		#endregion
	}
	#endregion
}
