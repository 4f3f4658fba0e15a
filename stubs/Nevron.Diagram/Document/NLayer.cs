// Stand-in for outside code: layers, the layer collection and the stencil of the outside Nevron.Diagram
// namespace, written from what the project's code calls. They are Dom composites (INElementComposite),
// so inserts and removes are recorded by the document's history service.
using System;
using Nevron.Dom;

namespace Nevron.Diagram
{
	#region NLayer

	/// <summary>
	/// A layer of a drawing document: shapes drawn in the order of its children. A shape inserted
	/// without a name gets one that is unique in the layer.
	/// </summary>
	[Serializable]
	public partial class NLayer : NDiagramElement, INElementComposite
	{
		/// <summary>
		/// An empty, visible layer.
		/// </summary>
		public NLayer()
		{
			m_ChildrenImpl = new NLayerChildrenImpl();
			m_ChildrenImpl.UpdateReferences(this);
		}

		/// <summary>
		/// Gets the smart paint service of the document, or null.
		/// </summary>
		public NSmartPaintService SmartPaintService
		{
			get
			{
				NDrawingDocument document = Document;
				return document == null ? null : document.SmartPaintService;
			}
		}
	}

	/// <summary>
	/// The child list of a layer: names the shapes inserted without a name.
	/// </summary>
	[Serializable]
	internal class NLayerChildrenImpl : NElementCompositeImpl
	{
		public NLayerChildrenImpl()
		{
		}

		protected override void OnInserting(int index, INNode node)
		{
			NDiagramElement element = node as NDiagramElement;
			if (element != null && string.IsNullOrEmpty(element.Name))
			{
				string baseName = element.GetType().Name;
				int number = Count + 1;
				while (NameUsed(baseName + number))
					number++;
				element.Name = baseName + number;
			}
			base.OnInserting(index, node);
		}

		private bool NameUsed(string name)
		{
			foreach (object child in this)
			{
				NDiagramElement element = child as NDiagramElement;
				if (element != null && element.Name == name)
					return true;
			}
			return false;
		}
	}

	#endregion

	#region NLayerCollection

	/// <summary>
	/// The layers of a drawing document, drawn in order.
	/// </summary>
	[Serializable]
	public partial class NLayerCollection : NDiagramElement, INElementComposite
	{
		/// <summary>
		/// An empty collection.
		/// </summary>
		public NLayerCollection()
		{
			CreateChildrenImpl();
		}

		/// <summary>
		/// The layer at an index.
		/// </summary>
		public new NLayer GetChildAt(int index)
		{
			return (NLayer)base.GetChildAt(index);
		}
		/// <summary>
		/// Only layers can be inserted.
		/// </summary>
		public override bool CanInsertChild(int index, INNode node)
		{
			return node is NLayer && base.CanInsertChild(index, node);
		}
	}

	#endregion

	#region NStencil

	/// <summary>
	/// A stencil: named shapes (e.g. custom arrowheads looked up by name).
	/// </summary>
	[Serializable]
	public partial class NStencil : NDiagramElement, INElementComposite
	{
		/// <summary>
		/// An empty stencil.
		/// </summary>
		public NStencil()
		{
			CreateChildrenImpl();
		}
	}

	#endregion
}
