namespace SysaVo.ChartFX
{
	using System;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing.Design;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
	using SysaVo.ChartFX.Design;
	using SysaVo.ChartFX.Base;

	/// <summary>
	/// Provides methods and properties that represents a data condition
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class Condition : MarshalByRefObject, IPersistable
	{
		private double m_from;
		private double m_through;
		private bool m_fromOpen;
		private bool m_throughOpen;
		private bool m_inverse;
		private bool m_active;
		private DataElement m_dataElem;
		internal IRefreshable owner;

		/// <summary>
		/// Initializes a new instance of type <see cref="Condition"/>
		/// </summary>
		public Condition()
		{
			m_from = Double.NegativeInfinity;
			m_through = Double.PositiveInfinity;
			m_active = true;
			m_dataElem = DataElement.UseYAsEntry;
		}

		internal Condition(IRefreshable container) : this()
		{
			owner = container;
		}

		void IPersistable.Serialize(bool bWrite, IPersistBase pb)
		{
			pb.Serialize("From", ref m_from, Double.NegativeInfinity);
			pb.Serialize("To", ref m_through, Double.PositiveInfinity);
			pb.Serialize("FromOpen", ref m_fromOpen, false);
			pb.Serialize("ToOpen", ref m_throughOpen, false);
			pb.Serialize("Inverse", ref m_inverse, false);
			pb.Serialize("Active", ref m_active, true);
			m_dataElem = (DataElement)pb.Serialize("DataElement", m_dataElem, DataElement.UseYAsEntry);
		}
	
		/// <summary>
		/// Gets or sets first data value to be included in the represented condition, default if <see cref="From"/> is <see cref="double.NegativeInfinity"/>
		/// </summary>
		[DefaultValue(Double.NegativeInfinity)]
		[EldevexDescription("Condition.From")]
		[NotifyParentProperty(true)]
		public double From
		{
			get { return m_from; }
			set
			{
				m_from = value;
				NotifyContainer();
			}
		}
		
		/// <summary>
		/// Gets or sets a value indicating whether the value of <see cref="From"/> is included in the <see cref="Condition"/> or not
		/// </summary>
		[DefaultValue(false)]
		[EldevexDescription("Condition.FromOpen")]
		[NotifyParentProperty(true)]
		public bool FromOpen
		{
			get { return m_fromOpen; }
			set
			{
				m_fromOpen = value;
				NotifyContainer();
			}
		}
	
		/// <summary>
		/// Gets or sets last data value to be included in the represented condition, default if <see cref="To"/> is <see cref="double.PositiveInfinity"/>
		/// </summary>
		[EldevexDescription("Condition.To")]
		[DefaultValue(Double.PositiveInfinity)]
		[NotifyParentProperty(true)]
		public double To 
		{
			get { return m_through; }
			set
			{
				m_through = value;
				NotifyContainer();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the value of <see cref="To"/> is included in the <see cref="Condition"/> or not
		/// </summary>
		[NotifyParentProperty(true)]
		[DefaultValue(false)]
		[EldevexDescription("Condition.ToOpen")]
		public bool ToOpen
		{
			get { return m_throughOpen; }
			set
			{
				m_throughOpen = value;
				NotifyContainer();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the value of <see cref="To"/> and <see cref="From"/> are considered to be exterior to the condition or not
		/// </summary>
		[EldevexDescription("Condition.Inverse")]
		[DefaultValue(false)]
		[NotifyParentProperty(true)]
		public bool Inverse
		{
			get { return m_inverse; }
			set
			{
				m_inverse = value;
				NotifyContainer();
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the value is active or not
		/// </summary>
		[DefaultValue(true)]
		[EldevexDescription("Condition.Active")]
		[NotifyParentProperty(true)]
		public bool Active
		{
			get { return m_active; }
			set
			{
				m_active = value;
				NotifyContainer();
			}
		}

		/// <summary>
		/// Gets or sets the data element type which will be used as reference for determining if the data must be included in the <see cref="Condition"/>
		/// </summary>
		[DefaultValue(DataElement.UseYAsEntry)]
		[EldevexDescription("Condition.DataElement")]
		[NotifyParentProperty(true)]
		public DataElement DataElement
		{
			get { return m_dataElem; }
			set
			{
				m_dataElem = value;
				NotifyContainer();
			}
		}

		/// <summary>
		/// Evaluates the specified value to determine if it matches the condition
		/// </summary>
		/// <param name="value">The value to evaluate</param>
		/// <returns>A boolean value which indicates whether the <paramref name="value"/> matches the condition or not</returns>
		public bool Evaluate(double value)
		{
			// FromOpen and ToOpen make the matching bound exclusive; with From 2 and FromOpen, 2
			// fails while 2.1 passes.
			bool fromCondition = (m_fromOpen ? value > m_from : value >= m_from);
			bool throughCondition = (m_throughOpen ? value < m_through : value <= m_through);

			if (!m_inverse)
				return (fromCondition && throughCondition);
			// Inverse matches only values outside the range, with the open/closed rule applying to
			// each bound as usual.
			return (!fromCondition || !throughCondition);
		}

		private void NotifyContainer()
		{
			if (owner != null)
				owner.Refresh();
		}

		/// <summary>
		/// Inactive conditions never match; for X data without X values the 1-based point number is
		/// used, otherwise a missing array gives no match.
		/// </summary>
		internal bool EvaluateAt(int nSerie, int idx, IData data)
		{
			if (!m_active)
				return false;
			IDataArrayEx referenceData;
			double reference = Double.NaN;
			switch(m_dataElem)
			{
				case DataElement.UseYAsEntry:
					referenceData = data.Values;
					break;
				case DataElement.UseX:
					referenceData = data.XValues;
					reference = idx+1;
					break;
				default:
					referenceData = data.IniValues;
					break;
			}
			if (referenceData.HasData)
				reference = referenceData[data.GetDataIndexFromOffset(nSerie, idx)];
			else if (Double.IsNaN(reference))
				return false;
			return Evaluate(reference);
		}		
	}
	/// <summary>
	/// Defines a condition and the attributes to be applied to data for which the condition evaluates to true.
	/// </summary>
	[TypeConverter("SysaVo.ChartFX.Designer.InstanceDescriptorConverter,ChartFX.Designer, Version=6.2.1342.0")]
	public class ConditionalAttributes : PointAttributes, IPersistable, IRequiresDisplayInfo, IRefreshable
	{
		internal Condition condition;
		private string m_strLegend;
		private ChartCore m_chart;
		private int seriesIndex;
		internal bool isMatched;

		/// <summary>
		/// Creates an instance of <see cref="ConditionalAttributes"/> class
		/// </summary>
		public ConditionalAttributes()
		{
			this.seriesIndex = -1;
		}
		
		void IPersistable.Serialize(bool bWrite, IPersistBase pb)
		{
			SerializeAttributes(bWrite, pb);
			pb.Serialize("Label", ref m_strLegend, null);
			pb.Serialize("Series", ref seriesIndex, -1);
			// After reading, the condition is re-linked so its edits refresh this object.
			condition = (Condition)pb.Serialize("Condition", condition, "Condition", ObjFlags.None);
			if (!bWrite && condition != null)
				condition.owner = this;
		}

		void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo displayInfo)
		{
			ApplyDisplayInfo(displayInfo);
			m_chart = ((ChartDisplayInfo)displayInfo).OwnerChart;
		}

		/// <summary>
		/// Condition edits only trigger a recalculation in design mode.
		/// </summary>
		void IRefreshable.Refresh()
		{
			if (m_chart != null && m_chart.IsDesignMode)
				m_chart.m_chart.Recalculate();
		}

		/// <summary>
		/// isMatched is cleared on every call so it only reflects the most recent point tested;
		/// Series -1 matches every series.
		/// </summary>
		internal bool Matches(int nSerie, int nPoint, IData data)
		{
			isMatched = false;
			if (condition != null)
			{
				if (seriesIndex == -1 || seriesIndex == nSerie)
				{
					if (condition.EvaluateAt(nSerie, nPoint, data))
					{
						isMatched = true;
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Gets or sets properties that determine whether to apply this conditional attribute.
		/// </summary>
		[EldevexDescription("ConditionalAttributes.Condition")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Condition Condition
		{
			get
			{
				// Created lazily and linked to this object so condition changes are reported back.
				if (condition == null)
					condition = new Condition(this);
				return condition;
			}
			set
			{
				condition = value;
				if (m_chart != null)
					m_chart.m_chart.Recalculate();
			}
		}

		/// <summary>
		/// Gets or sets text to be use as the text of inclusion in the corresponding <see cref="SysaVo.ChartFX.Legend"/>.
		/// </summary>
		[DefaultValue(null)]
		[NotifyParentProperty(true)]
		public string Legend
		{
			get { return m_strLegend; }
			set
			{
				m_strLegend = value;
				NotifySetProp(SetPropFlag.VisualData);
				if (m_chart != null)
					m_chart.m_chart.RefreshLegendContents();
			}
		}

		/// <summary>
		/// Zero-based index of the series to which the <see cref="ConditionalAttributes"/> will have any efect.
		/// Any series if <see cref="Series"/> is -1
		/// </summary>
		[EldevexDescription("ConditionalAttributes.Series")]
		[DefaultValue(-1)]
		[NotifyParentProperty(true)]
		public int Series
		{
			get { return seriesIndex; }
			set
			{
				this.seriesIndex = value;
				if (m_chart != null)
					m_chart.m_chart.Recalculate();
			}
		}

		/// <summary>
		/// Returns a string that represents the current object.
		/// </summary>
		public override string ToString()
		{
			if (m_strLegend == null)
				return base.ToString();
			return m_strLegend;
		}
	}
}
