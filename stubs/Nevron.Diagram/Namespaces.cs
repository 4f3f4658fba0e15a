// Stand-in for outside code: the namespaces of the outside diagram assembly that project files import
// (Nevron.Diagram.Shapes, Nevron.Diagram.Serialization, Nevron.GraphicsCore.Design, Nevron.Geometry,
// Nevron.Editors), written from the callers. Namespaces only Visual Basic files import with nothing
// used (Nevron.Graphics, Nevron.Drawing, Nevron.IO ...) are left out: VB only warns about them, and
// declaring them would make System.Drawing.Graphics, System.Drawing and System.IO ambiguous there.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Nevron.Diagram.Shapes
{
	/// <summary>
	/// Placeholder: the namespace is imported, nothing of it is used.
	/// </summary>
	public sealed class NShapesNamespace { }
}

namespace Nevron.Diagram.Serialization
{
	/// <summary>
	/// Placeholder: the namespace is imported, nothing of it is used.
	/// </summary>
	public sealed class NSerializationNamespace { }
}

namespace Nevron.GraphicsCore.Design
{
	/// <summary>
	/// Placeholder: the namespace is imported, nothing of it is used.
	/// </summary>
	public sealed class NGraphicsCoreDesignNamespace { }
}

namespace Nevron.GraphicsCore
{
	/// <summary>
	/// Placeholder: imported as a type, nothing of it is used.
	/// </summary>
	public static class NGraphicsUtilities { }
}

namespace Nevron.Geometry
{
	#region NGeometryExtensions
	/// <summary>
	/// Geometry helpers on System.Drawing types.
	/// </summary>
	public static class NGeometryExtensions
	{
		/// <summary>
		/// Gets the centre point of a rectangle.
		/// </summary>
		public static PointF GetCenterPoint(this RectangleF rect)
		{
			return new PointF(rect.X + rect.Width / 2f, rect.Y + rect.Height / 2f);
		}
	}
	#endregion
}

namespace Nevron.Editors
{
	#region NPointFEditor
	/// <summary>
	/// Edits a PointF in a small modal dialog with an X and a Y field.
	/// </summary>
	public class NPointFEditor : UITypeEditor
	{
		/// <summary>
		/// The editor is modal.
		/// </summary>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{
			return UITypeEditorEditStyle.Modal;
		}

		/// <summary>
		/// Shows the dialog and returns the edited point, or the given value when cancelled.
		/// </summary>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			PointF point = value is PointF ? (PointF)value : PointF.Empty;
			using(Form form = new Form())
			{
				form.Text = "PointF";
				form.FormBorderStyle = FormBorderStyle.FixedDialog;
				form.StartPosition = FormStartPosition.CenterParent;
				form.ClientSize = new Size(200, 100);
				form.MinimizeBox = form.MaximizeBox = false;
				TextBox x = AddField(form, "X", point.X, 10);
				TextBox y = AddField(form, "Y", point.Y, 40);
				Button ok = new Button();
				ok.Text = "OK";
				ok.DialogResult = DialogResult.OK;
				ok.SetBounds(110, 70, 80, 24);
				form.Controls.Add(ok);
				form.AcceptButton = ok;

				IWindowsFormsEditorService service = provider == null ? null : provider.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
				DialogResult result = service != null ? service.ShowDialog(form) : form.ShowDialog();
				if(result != DialogResult.OK)
					return value;

				float fx, fy;
				if(!float.TryParse(x.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out fx) ||
					!float.TryParse(y.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out fy))
					return value;
				return new PointF(fx, fy);
			}
		}

		private static TextBox AddField(Form form, string caption, float value, int top)
		{
			Label label = new Label();
			label.Text = caption;
			label.SetBounds(10, top + 3, 20, 20);
			TextBox box = new TextBox();
			box.Text = value.ToString(CultureInfo.CurrentCulture);
			box.SetBounds(40, top, 150, 20);
			form.Controls.Add(label);
			form.Controls.Add(box);
			return box;
		}
	}
	#endregion

	#region PointFEditor
	/// <summary>
	/// Second name of the PointF editor.
	/// </summary>
	public class PointFEditor : NPointFEditor
	{
	}
	#endregion
}
