using System;
using System.ComponentModel;

namespace SysaVo.ChartFX
{
	/// <summary>
	/// A read-only property descriptor of a fixed type; the derived descriptors read the value
	/// of their column from the provider's current row.
	/// </summary>
	internal abstract class TypedDescriptor : PropertyDescriptor
	{
		internal Type m_type;

		internal TypedDescriptor(string sName, Type type) : base(sName, null)
		{
			m_type = type;
		}

		internal TypedDescriptor() : this(string.Empty, typeof(object))
		{
		}

		public override Type PropertyType
		{
			get { return m_type; }
		}

		public override Type ComponentType
		{
			get { return typeof(object); }
		}

		public override bool IsReadOnly
		{
			get { return true; }
		}

		public override bool CanResetValue(object component)
		{
			return false;
		}

		public override void ResetValue(object component)
		{
		}

		public override void SetValue(object component, object value)
		{
			throw new NotSupportedException();
		}

		public override bool ShouldSerializeValue(object component)
		{
			return false;
		}
	}
}
