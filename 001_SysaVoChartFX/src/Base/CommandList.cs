using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX.Base
{
	/// <summary>
	/// The sub-command IDs of a command (or the item values of a check-box list), in menu order;
	/// -1 stands for a separator.
	/// </summary>
	internal partial class CommandList : ICommandList, IEnumerable
	{
		private ArrayList m_ids = new ArrayList();

		internal CommandList()
		{
		}

		public int this[int p0]
		{
			get { return (int) m_ids[p0]; }
			set { m_ids[p0] = value; }
		}

		public System.Collections.IEnumerator GetEnumerator()
		{
			return m_ids.GetEnumerator();
		}

		/// <summary>
		/// Setting the count cuts the list or pads it with separators.
		/// </summary>
		public int Count
		{
			get { return m_ids.Count; }
			set
			{
				if (value < m_ids.Count)
					m_ids.RemoveRange(value, m_ids.Count - value);
				while (m_ids.Count < value)
					m_ids.Add(-1);
			}
		}

		internal void Add(int id)
		{
			m_ids.Add(id);
		}

		internal void Insert(int index, int count)
		{
			for (int i = 0; i < count; i++)
				m_ids.Insert(index, -1);
		}

		internal void RemoveAt(int index)
		{
			m_ids.RemoveAt(index);
		}

		internal int IndexOf(int id)
		{
			return m_ids.IndexOf(id);
		}
	}
}
