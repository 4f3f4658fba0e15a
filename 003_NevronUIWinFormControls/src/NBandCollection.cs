/*
 * The band list of an NPanelBar, which mirrors its changes into the bar's Controls. Inserting adds
 * the band control, removing takes it out, and clearing removes the NBand children.
 */
namespace Nevron.UI.WinForm.Controls;

public class NBandCollection : NCollectionBase
{
	private NPanelBar m_Parent;

	internal NBandCollection(NPanelBar parent)
	{
		m_Parent = parent;
	}

	public int Add(NBand band)
	{
		// A band already in the list is not added again, and -1 is returned; AddRange skips such
		// bands silently.
		if (!base.List.Contains(band))
		{
			return base.List.Add(band);
		}
		return -1;
	}

	public void AddRange(NBand[] bands)
	{
		foreach (NBand band in bands)
		{
			Add(band);
		}
	}

	public NBand this[int index] => (NBand)base.List[index];

	public void Remove(NBand band)
	{
		base.List.Remove(band);
	}

	public bool Contains(NBand band)
	{
		return base.List.Contains(band);
	}

	public int IndexOf(NBand band)
	{
		return base.List.IndexOf(band);
	}

	protected override void OnInsertComplete(int index, object value)
	{
		base.OnInsertComplete(index, value);
		NBand nBand = value as NBand;
		if (!(m_Parent == null) && !m_Parent.Controls.Contains(nBand))
		{
			m_Parent.Controls.Add(nBand);
		}
	}

	protected override void OnRemoveComplete(int index, object value)
	{
		base.OnRemoveComplete(index, value);
		NBand nBand = value as NBand;
		if (m_Parent.Controls.Contains(nBand))
		{
			m_Parent.Controls.Remove(nBand);
		}
	}

	protected override void OnClear()
	{
		base.OnClear();
		// Runs from the end so removing a child does not shift the indices still to be visited. It
		// removes every NBand child, whether listed or not.
		for (int num = m_Parent.Controls.Count - 1; num >= 0; num--)
		{
			if (m_Parent.Controls[num] is NBand)
			{
				m_Parent.Controls.RemoveAt(num);
			}
		}
	}
}
