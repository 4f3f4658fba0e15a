using Nevron.Utility;

namespace Nevron.Diagram.Layout
{
	/// <summary>
	/// The field selections NLayout.Clone passes to NReflector.DeepClone: every instance field is
	/// deep copied (so a clone shares no cluster layout with the original), none by reference.
	/// </summary>
	internal static class BindingFlags
	{
		public const NReflectorFlags DefaultForClone = NReflectorFlags.Public | NReflectorFlags.NonPublic | NReflectorFlags.Instance;
		public const NReflectorFlags DefaultForCloneReferences = 0;
	}
}
