// Stand-in for the reference interfaces of the outside Nevron.Utility assembly
// (INReferenceProvider, INReferenceHolder, NReferenceFieldAttribute), written from the callers.
using System;

namespace Nevron.Utility
{
	#region INReferenceProvider
	/// <summary>
	/// An object that hands out references of a requested type (itself or one it can reach).
	/// </summary>
	public interface INReferenceProvider
	{
		/// <summary>
		/// Returns an object of the requested type, or null if there is none.
		/// </summary>
		object ProvideReference(Type referenceType);
	}
	#endregion

	#region INReferenceHolder
	/// <summary>
	/// An object that caches references obtained from a provider.
	/// </summary>
	public interface INReferenceHolder
	{
		/// <summary>
		/// Re-resolves the cached references through the given provider.
		/// </summary>
		void UpdateReferences(INReferenceProvider provider);
		/// <summary>
		/// Re-creates the members that are not serialized.
		/// </summary>
		void CreateNonSerializedObjects();
		/// <summary>
		/// Gets the provider last given to UpdateReferences.
		/// </summary>
		INReferenceProvider GetReferenceProvider();
	}
	#endregion

	#region NReferenceFieldAttribute
	/// <summary>
	/// Marks a field that refers back into the owning tree. NReflector neither clones nor restores such fields.
	/// </summary>
	[AttributeUsage(AttributeTargets.Field)]
	public class NReferenceFieldAttribute : Attribute
	{
	}
	#endregion
}
