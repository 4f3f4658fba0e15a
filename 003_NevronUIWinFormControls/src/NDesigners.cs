using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Nevron.UI.WinForm.Controls
{
	#region Designers
	/// <summary>
	/// Design-time support of the buttons: a plain control designer.
	/// </summary>
	public class NControlDesigner : ControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NDockingToolbar: a plain control designer.
	/// </summary>
	public class NDockingToolbarDesigner : ControlDesigner
	{
	}

	/// <summary>
	/// Design-time support of NCommandBarsManager: a plain component designer.
	/// </summary>
	public class NCommandBarsManagerDesigner : ComponentDesigner
	{
	}

	/// <summary>
	/// Design-time support of NContextMenu: a plain component designer.
	/// </summary>
	public class ContextMenuDesigner : ComponentDesigner
	{
	}

	/// <summary>
	/// Design-time support of NCommand: a plain component designer.
	/// </summary>
	public class NCommandDesigner : ComponentDesigner
	{
	}
	#endregion

	#region NCommandImageIndexEditor
	/// <summary>
	/// Edits an image index in a PropertyGrid: drops down the images of the ImageList property of
	/// the edited object, and paints the image of the current index beside the value.
	/// </summary>
	public class NCommandImageIndexEditor : UITypeEditor
	{
		#region Overrides
		/// <summary>
		/// The index is picked from a drop-down list.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.DropDown;
		}
		/// <summary>
		/// Drops down the images of the edited object's image list and returns the index picked.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			IWindowsFormsEditorService service = provider == null ? null : provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
			if (service == null)
				return value;

			ImageList images = GetImageList(context);
			ListBox list = new ListBox();
			list.DrawMode = DrawMode.OwnerDrawFixed;
			list.ItemHeight = 20;
			list.BorderStyle = BorderStyle.None;
			list.Items.Add(-1);
			int count = images == null ? 0 : images.Images.Count;
			for (int i = 0; i < count; i++)
				list.Items.Add(i);
			list.SelectedItem = value is int && (int)value < count ? value : -1;
			list.Height = Math.Min(list.Items.Count, 10) * list.ItemHeight + 2;
			list.DrawItem += delegate(object sender, DrawItemEventArgs e)
			{
				if (e.Index < 0)
					return;
				e.DrawBackground();
				int index = (int)list.Items[e.Index];
				Rectangle rect = new Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 16, 16);
				if (index >= 0)
					e.Graphics.DrawImage(images.Images[index], rect);
				TextRenderer.DrawText(e.Graphics, index < 0 ? "(none)" : index.ToString(), e.Font, new Point(rect.Right + 4, e.Bounds.Y + 3), e.ForeColor);
			};
			list.Click += delegate { service.CloseDropDown(); };

			service.DropDownControl(list);
			object result = list.SelectedItem != null ? list.SelectedItem : value;
			list.Dispose();
			return result;
		}
		/// <summary>
		/// The image of the index is painted beside the value.
		/// </summary>
		public override bool GetPaintValueSupported(ITypeDescriptorContext context)
		{
			return true;
		}
		/// <summary>
		/// Paints the image of the index, when the edited object's image list holds it.
		/// </summary>
		public override void PaintValue(PaintValueEventArgs e)
		{
			ImageList images = GetImageList(e.Context);
			if (images == null || !(e.Value is int))
				return;
			int index = (int)e.Value;
			if (index >= 0 && index < images.Images.Count)
				e.Graphics.DrawImage(images.Images[index], e.Bounds);
		}
		#endregion

		#region Implementation
		/// <summary>
		/// Returns the value of the ImageList property of the edited object, or null.
		/// </summary>
		internal static ImageList GetImageList(ITypeDescriptorContext context)
		{
			if (context == null || context.Instance == null)
				return null;
			PropertyDescriptor property = TypeDescriptor.GetProperties(context.Instance)["ImageList"];
			return property == null ? null : property.GetValue(context.Instance) as ImageList;
		}
		#endregion
	}

	#endregion

	#region NCommandConverter
	/// <summary>
	/// Shows a command in a PropertyGrid as an object whose properties can be expanded.
	/// </summary>
	public class NCommandConverter : ExpandableObjectConverter
	{
	}
	#endregion

	#region NDummySerializer
	/// <summary>
	/// A designer serializer that writes and reads nothing: the object it is attached to is not
	/// kept in the designer's code.
	/// </summary>
	public class NDummySerializer : CodeDomSerializer
	{
		/// <summary>
		/// Writes no code for the object.
		/// </summary>
		public override object Serialize(IDesignerSerializationManager manager, object value)
		{
			return null;
		}
		/// <summary>
		/// Reads nothing.
		/// </summary>
		public override object Deserialize(IDesignerSerializationManager manager, object codeObject)
		{
			return null;
		}
	}
	#endregion
}
