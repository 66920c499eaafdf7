namespace SysaVo.ChartFX
{
	using System;
	using System.ComponentModel;
	using System.Windows.Forms;
	using System.Collections;
	using System.IO;
	using System.Data;
	using System.Text;
	using SysaVo.ChartFX.Base;

	/// <summary>
	/// Adapts a WinForms binding manager to IDataProvider so rows can be walked by moving the
	/// manager's Position.
	/// </summary>
	internal class BindingManagerProvider : IDataProvider
	{
		BindingManagerBase m_bindMgr;
		int m_count;
		bool m_firstMove;

		public BindingManagerProvider(BindingManagerBase bindMgr)
		{
			m_bindMgr = bindMgr;
			// Count is captured once here, so MoveNext walks only the rows present when this
			// provider was built.
			m_count = m_bindMgr.Count;
			m_firstMove = true;
		}

		#region IDataProvider Members
		PropertyDescriptorCollection IDataProvider.GetItemProperties()
		{
			return m_bindMgr.GetItemProperties();
		}

		object IDataProvider.Current
		{
			get
			{
				return m_bindMgr.Current;
			}
		}

		int IDataProvider.Position
		{
			get
			{
				return m_bindMgr.Position;
			}
			set
			{
				m_bindMgr.Position = value;
			}
		}

		int IDataProvider.Count
		{
			get
			{
				return m_bindMgr.Count;
			}
		}

		/// <summary>
		/// The first call reports whether any row exists and moves the manager to row 0, wherever
		/// it stood. Later calls advance Position until it reaches the captured last index.
		/// </summary>
		bool IDataProvider.MoveNext()
		{
			if (m_firstMove)
			{
				m_firstMove = false;
				// The walk starts at row 0 (Mono's CurrencyManager can also stand at -1 over rows).
				if (m_count != 0)
					m_bindMgr.Position = 0;
				return m_count != 0;
			}
			// Stops at m_count - 1; with m_count of 3, positions 0, 1 and 2 are visited.
			if (m_bindMgr.Position == m_count - 1)
				return false;
			m_bindMgr.Position++;
			return true;
		}

		DataProviderFlags IDataProvider.Flags
		{
			get
			{
				return DataProviderFlags.NativeDesrcibed | DataProviderFlags.NativePositioning;
			}
		}
		#endregion
	}

	/// <summary>
	/// Controls settings regarding the binding of the <see cref="ChartCore"/> to a data source.
	/// </summary>
	/// <remarks>
	/// <para>
	/// Refer to <see cref="ChartCore.DataSource"/> to read about how <b>ChartFX</b> determines
	/// the type of data by default.
	/// </para>
	/// </remarks>
	public sealed class DataSourceSettings
	{
		/// <summary>
		/// Refreshing guards against reentrant Reset notifications raised while Rebind is running.
		/// RefreshPending makes the next non-rebind refresh request be swallowed once.
		/// </summary>
		enum DataSourceFlags
		{
			Refreshing = 1,
			RefreshPending = 2
		};

		object m_dataSourceObj;
		ChartCore m_chart;
		ListChangedEventHandler m_onListChanged;
		DataRowChangeEventHandler m_onRowChanged;
		DataColumnChangeEventHandler m_onColumnChanged;
		DataSourceFlags m_flags;
		DataTypeCollection m_dataOverrides;
		DataStyle m_dataStyle;
		string m_labelSep;
		bool m_doResolution;

		internal DataSourceSettings(ChartCore chart)
		{
			m_chart = chart;
			m_onListChanged = new ListChangedEventHandler(this.OnListChanged);
			m_onRowChanged = new DataRowChangeEventHandler(this.OnRowChanged);
			m_onColumnChanged = new DataColumnChangeEventHandler(this.OnColumnChanged);
			m_dataStyle = DataStyle.None;
			m_labelSep = " - ";
		}

		/// <summary>
		/// Tries a native provider first, then a data reader, and finally the form's
		/// BindingContext. The BindingContext lookup uses m_dataSourceObj, not the argument.
		/// </summary>
		internal IDataProvider ResolveProvider(object dataSource)
		{
			IDataProvider dataProvider = dataSource as IDataProvider;
			if (dataProvider != null)
				return dataProvider;

			IDataReader dataReader = dataSource as IDataReader;
			if (dataReader != null)
				return new DataReaderProvider(dataReader);

			BindingContext bindCtx = m_chart.BindingContext;
			BindingManagerBase bindMgr = bindCtx[m_dataSourceObj];
			if (bindMgr != null)
				return new BindingManagerProvider(bindMgr);

			return null;
		}

		/// <summary>
		/// Overrides the default data types.
		/// </summary>
		[Browsable(false)]
		public DataTypeCollection DataType
		{
			get
			{
				if (m_dataOverrides == null)
					m_dataOverrides = new DataTypeCollection();
				return m_dataOverrides;
			}
		}

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[DefaultValue(DataStyle.None)]
		[Browsable(false)]
		public DataStyle DataStyle
		{
			get
			{
				return m_dataStyle;
			}
			set
			{
				m_dataStyle = value;
			}
		}

		/// <summary>
		/// Dataset to which ChartFX must be attached.
		/// </summary>
		public object DataSource
		{
			get
			{
				return m_dataSourceObj;
			}
			// Clears any pending refresh first, so a stale flag from an earlier source cannot
			// swallow this source's first change notification.
			set
			{
				m_flags &= ~DataSourceFlags.RefreshPending;
				// disconnect old list
				Disconnect();

				IDataProvider dataProvider = value as IDataProvider;
				if (dataProvider != null)
				{
					m_dataSourceObj = value;
					// Providers that position natively are only stored here; everything else is
					// read at once.
					if ((dataProvider.Flags & DataProviderFlags.NativePositioning) == 0)
						RefreshData(true);
					return;
				}

				m_dataSourceObj = value;
				// A source that exposes no IBindingList raises no change events, so it is read
				// immediately.
				if (!Connect())
				{
					RefreshData(true);
					return;
				}

				// A DataView is judged by its table's row count, and an empty table is not read
				// until it changes.
				if (value is DataView)
					value = ((DataView)value).Table;

				if (value is DataTable)
				{
					DataTable dataTable = (DataTable)value;
					if (dataTable.Rows.Count != 0)
						RefreshData(true);
				}
			}
		}

		/// <summary>
		/// String that separates the multiple fields returned by the data source that appear in the
		/// Label column.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Default value is "<b> - </b>" (space, dash, space)
		/// </para>
		/// </remarks>
		[DefaultValue(" - ")]
		[Browsable(false)]
		public string LabelSeparator
		{
			get
			{
				return m_labelSep;
			}
			set
			{
				m_labelSep = value;
			}
		}

		/// <summary>
		/// Numbers and booleans become values, and characters and strings become labels. Dates
		/// become x-values unless OxSerLabel turns them into labels. Dates also set m_doResolution
		/// so the X axis can switch to date formatting. Other type codes stay Unresolved.
		/// </summary>
		DataType GetDataTypeFromCode(TypeCode tc)
		{
			switch (tc)
			{
				case TypeCode.Boolean:
				case TypeCode.SByte:
				case TypeCode.Byte:
				case TypeCode.Int16:
				case TypeCode.UInt16:
				case TypeCode.Int32:
				case TypeCode.UInt32:
				case TypeCode.Int64:
				case TypeCode.UInt64:
				case TypeCode.Single:
				case TypeCode.Double:
				case TypeCode.Decimal:
					return SysaVo.ChartFX.DataType.Value;

				case TypeCode.Char:
				case TypeCode.String:
					return SysaVo.ChartFX.DataType.Label;
				case TypeCode.DateTime:
					if ((m_dataStyle & DataStyle.OxSerLabel) != 0)
						return SysaVo.ChartFX.DataType.Label;
					m_doResolution = true;
					return SysaVo.ChartFX.DataType.XValue;
			}
			return SysaVo.ChartFX.DataType.Unresolved;
		}

		/// <summary>
		/// When the items expose no properties, each item is itself the single column. Otherwise
		/// there is one entry per property.
		/// </summary>
		DataType[] GetItemTypes(IDataProvider dataProvider, PropertyDescriptorCollection props, out TypeCode[] typeCode, out int dataColumns, out bool useProps)
		{
			int i;
			int keyCount = 0;

			dataColumns = props.Count;
			m_doResolution = false;

			DataType[] dataTypes;
			DataType dataType;
			TypeCode tc;
			// With no properties, dataProvider.Current must already sit on a row, since its
			// runtime type decides the single column's type.
			if (dataColumns == 0)
			{
				dataColumns = 1;
				useProps = false;
				dataTypes = new DataType[1];
				typeCode = new TypeCode[1];

				tc = Type.GetTypeCode(dataProvider.Current.GetType());
				typeCode[0] = tc;
				dataTypes[0] = GetDataTypeFromCode(tc);
				return dataTypes;
			}

			useProps = true;
			dataTypes = new DataType[dataColumns];
			typeCode = new TypeCode[dataColumns];
			for (i = 0; i < dataColumns; i++)
			{
				PropertyDescriptor prop = props[i];

				tc = Type.GetTypeCode(prop.PropertyType);
				dataType = GetDataTypeFromCode(tc);
				// Under OneKeyCol or LastKeyCol, value columns alternate by value-column index.
				// For example, the 1st and 3rd value columns become XValue or IniValue, and the
				// 2nd and 4th stay Value.
				if (dataType == SysaVo.ChartFX.DataType.Value)
				{
					if ((m_dataStyle & DataStyle.OneKeyCol) != 0)
					{
						if ((keyCount & 1) == 0)
							dataType = SysaVo.ChartFX.DataType.XValue;
					}
					else if ((m_dataStyle & DataStyle.LastKeyCol) != 0)
					{
						if ((keyCount & 1) == 0)
							dataType = SysaVo.ChartFX.DataType.IniValue;
					}
					++keyCount;
				}

				typeCode[i] = tc;
				dataTypes[i] = dataType;
			}
			return dataTypes;
		}

		double ConvertToDouble(TypeCode tc, object o)
		{
			switch (tc)
			{
				case TypeCode.Boolean:
					return ((bool)o) ? (double)1 : (double)0;
				case TypeCode.Byte:
					return ((byte)o);
				case TypeCode.Char:
					return ((char)o);
				case TypeCode.DateTime:
					return DrawingUtils.ToOADateValue((DateTime)o);
				case TypeCode.Decimal:
					return decimal.ToDouble((decimal)o);
				case TypeCode.Double:
					return ((double)o);
				case TypeCode.Int16:
					return ((short)o);
				case TypeCode.Int32:
					return ((int)o);
				case TypeCode.Int64:
					return ((long)o);
				case TypeCode.SByte:
					return ((sbyte)o);
				case TypeCode.Single:
					return ((float)o);
				case TypeCode.String:
					// Strings are parsed with the chart's number format, and text that does not
					// parse throws from here.
					return Double.Parse((string)o, m_chart.NumberTranslator);
				case TypeCode.UInt16:
					return ((ushort)o);
				case TypeCode.UInt32:
					return ((uint)o);
				case TypeCode.UInt64:
					return ((ulong)o);
			}
			// Any type code without a case converts to 0.
			return 0d;
		}

		string ConvertToString(TypeCode tc, object o, Axis axis)
		{
			if (tc == TypeCode.String)
				return (string)o;
			if (tc == TypeCode.DateTime)
			{
				DateTime dt = (DateTime)o;

				ValueFormat vf = axis.labelsFormat;
				// Dates use the axis format only when its kind is Date or a later AxisFormat
				// member, and fall back to the short date string otherwise.
				if ((int)vf.formatKind >= (int)AxisFormat.Date)
					return vf.FormatDateTime(dt);

				return dt.ToShortDateString();
			}
			return o.ToString();
		}

		/// <summary>
		/// An IListSource yields its list, and a DataView is its own binding list. Any other plain
		/// IBindingList stays unconnected, so the DataSource setter reads it at once.
		/// </summary>
		IBindingList IBindingListObj
		{
			get
			{
				if (m_dataSourceObj == null)
					return null;

				IListSource listSource = m_dataSourceObj as IListSource;
				if (listSource == null)
					return m_dataSourceObj as DataView;
				
				IList list = listSource.GetList();
				if (list == null)
					return null;
				
				return list as IBindingList;
			}
		}

		void OnListChanged(Object o, ListChangedEventArgs ev)
		{
			// Only Reset triggers a reload. Column-change handlers are detached during the reload
			// so the chart's own data writes do not re-enter RefreshData.
			if (ev.ListChangedType == ListChangedType.Reset && (m_flags & DataSourceFlags.Refreshing) == 0)
			{
				m_flags &= ~DataSourceFlags.RefreshPending;
				DisconnectColumnChanges();
				RefreshData(false);
				ConnectColumnChanges();
			}
		}

		void OnRowChanged(Object o, DataRowChangeEventArgs ev)
		{
			RefreshData(false);
		}

		void OnColumnChanged(Object o, DataColumnChangeEventArgs ev)
		{
			RefreshData(false);
		}

		void ConnectColumnChanges()
		{
			DataTable dataTable = m_dataSourceObj as DataTable;
			if (dataTable != null)
			{
				dataTable.RowDeleted += m_onRowChanged;
				dataTable.ColumnChanged += m_onColumnChanged;
			}
		}

		void DisconnectColumnChanges()
		{
			DataTable dataTable = m_dataSourceObj as DataTable;
			if (dataTable != null)
			{
				dataTable.RowDeleted -= m_onRowChanged;
				dataTable.ColumnChanged -= m_onColumnChanged;
			}
		}

		void Disconnect()
		{
			DisconnectColumnChanges();
			IBindingList bindingList = IBindingListObj;
			if (bindingList != null)
				bindingList.ListChanged -= m_onListChanged;
		}

		bool Connect()
		{
			IBindingList bindingList = IBindingListObj;
			if (bindingList != null)
			{
				bindingList.ListChanged += m_onListChanged;
				return true;
			}
			return false;
		}

		/// <summary>
		/// When needsRebind is true, the method reads the source and also arms RefreshPending, so
		/// the next event-driven refresh is skipped as redundant. When needsRebind is false and a
		/// refresh is pending, the method only clears the flag.
		/// </summary>
		internal void RefreshData(bool needsRebind)
		{
			if (needsRebind)
			{
				m_flags |= DataSourceFlags.RefreshPending;
			}
			else if ((m_flags & DataSourceFlags.RefreshPending) != 0)
			{
				m_flags &= ~DataSourceFlags.RefreshPending;
				return;
			}

			// These flags bracket Rebind, and are cleared also when Rebind throws.
			m_chart.ItemStatus |= ChartPaintFlags.DoingDataBinding;
			m_flags |= DataSourceFlags.Refreshing;
			try
			{
				Rebind();
			}
			finally
			{
				m_flags &= ~DataSourceFlags.Refreshing;
				m_chart.ItemStatus &= ~ChartPaintFlags.DoingDataBinding;
			}
			m_chart.OnSetProp(m_chart.Prop.AxisModel);
		}

		void Rebind()
		{
			if (m_dataSourceObj == null)
				return;

			IDataProvider dataProvider = ResolveProvider(m_dataSourceObj);
			if (dataProvider == null)
				return;

			// The provider's position is restored after the walk so bound controls keep their
			// current row.
			int oldPosition = dataProvider.Position;
			m_chart.ChartArea.ClearData(ClearDataFlag.All);

			PropertyDescriptorCollection props = dataProvider.GetItemProperties();
			DataProviderFlags dataProviderFlags = dataProvider.Flags;

			TypeCode[] typeCodes;
			int dataColumns;
			bool useProps;
			DataType[] dataTypes = GetItemTypes(dataProvider, props, out typeCodes, out dataColumns, out useProps);

			// use native resolution if provider supports this
			IDataProviderEx dataProviderEx = dataProvider as IDataProviderEx;
			// Native resolution replaces the inferred types entirely, and the array it returns is
			// indexed per column below.
			if (dataProviderEx != null)
				dataTypes = (DataType[])dataProviderEx.GetObjectEx(DataProviderEx.Resolution);

			// Data overrides
			if (m_dataOverrides != null && (dataProviderFlags & DataProviderFlags.NativeResolution) == 0)
			{
				// Overrides apply only to columns that exist. Entries left Unresolved keep the
				// inferred type; NotUsed leaves the column out.
				int overrides = Math.Min(dataColumns, ((ICollection)m_dataOverrides).Count);
				int i;
				for (i = 0; i < overrides; i++)
				{
					if (m_dataOverrides[i] != SysaVo.ChartFX.DataType.Unresolved)
						dataTypes[i] = m_dataOverrides[i];
				}
			}

			// An empty source leaves the chart cleared and data closed off without opening.
			if (!dataProvider.MoveNext())
				return;

			// set flags
			bool useFirstAsKey = (m_dataStyle & DataStyle.YLabels) != 0;
			DataAccessMode accessMode = DataAccessMode.AddPoints;
			if ((m_dataStyle & DataStyle.Rows) != 0 || (dataProviderFlags & DataProviderFlags.NativeSeriesDescribed) != 0)
				accessMode |= DataAccessMode.ByRows;

			bool autoIndex = ((dataProviderFlags & DataProviderFlags.NativeIndexing) == 0);

			// get counts
			int labels = 0;
			int keyLabels = 0;
			int dataValues = 0;
			int xValues = 0;
			int iniValues = 0;
			int i2;
			for (i2 = 0; i2 < dataColumns; i2++)
			{
				switch (dataTypes[i2])
				{
					case SysaVo.ChartFX.DataType.Label:
						++labels;
						break;
					case SysaVo.ChartFX.DataType.Value:
						++dataValues;
						break;
					case SysaVo.ChartFX.DataType.XValue:
						++xValues;
						break;
					case SysaVo.ChartFX.DataType.IniValue:
						++iniValues;
						break;
					case SysaVo.ChartFX.DataType.KeyLabel:
						++keyLabels;
						break;
				}
			}

			// A single x column shared by several value series forces the series-per-column
			// layout.
			if (xValues == 1 && dataValues > 1)
				useFirstAsKey = false;

			if ((m_dataStyle & DataStyle.Stacking) == 0)
				m_chart.AxisXDepth.ResetStacking();

			// prepare data arrays
			IDataArrayEx mainData = m_chart.ChartArea.DataArray;
			LabelList mainLabels = null;
			LabelList subLabels = null;

			Axis labelAxis;
			if (labels > 0 || keyLabels > 0)
			{
				labelAxis = m_chart.AxisX;
				mainLabels = useFirstAsKey ? m_chart.SerLeg : m_chart.Legend;
				subLabels = useFirstAsKey ? m_chart.SerKey : m_chart.KeyLeg;
			}
			else
				labelAxis = null;
			LabelList serLabelList = useFirstAsKey ? m_chart.Legend : m_chart.SerLeg;

			// A reader or text provider reports -1 here, meaning the row count is unknown.
			int pointCount = dataProvider.Count;
			int seriesCount = dataValues;
			if (useFirstAsKey)
			{
				// With YLabels, rows become series and value columns become points. An unknown row
				// count starts with one series.
				seriesCount = (pointCount == -1) ? 1 : pointCount;
				pointCount = dataValues;
			}

			if (m_chart.XAxes != null)
				m_chart.XAxes.SuspendUpdate();

			m_chart.OpenData(DataAccessMode.Values | accessMode, seriesCount, pointCount);

			IDataArrayEx xData;
			if (xValues > 0)
			{
				m_chart.OpenData(DataAccessMode.XValues | accessMode, seriesCount, pointCount);
				xData = m_chart.ChartArea.DataArrayEx;

				if (m_doResolution && m_chart.AxisX.LabelsFormat.Format == AxisFormat.None)
					m_chart.AxisX.LabelsFormat.Format = AxisFormat.Date;
			}
			else
				xData = null;

			IDataArrayEx iniData;
			if (iniValues > 0)
			{
				m_chart.OpenData(DataAccessMode.IniValues | accessMode, seriesCount, pointCount);
				iniData = m_chart.ChartArea.DataYEx;
			}
			else
				iniData = null;

			int row = 0;
			int series = 0, point = 0;
			int xSeries = 0, xPoint = 0;
			TypeCode tcDBNull = Type.GetTypeCode(DBNull.Value.GetType());
			StringBuilder sbSerLabel = new StringBuilder(128);
			StringBuilder sbKeyLabel = new StringBuilder(128);
			object data;
			object obj;
			bool isNull;
			do
			{
				data = dataProvider.Current;
				for (i2 = 0; i2 < dataColumns; i2++)
				{
					if (useProps)
					{
						PropertyDescriptor prop = props[i2];
						obj = prop.GetValue(data);
					}
					else
						obj = data;

					isNull = (obj == null || Type.GetTypeCode(obj.GetType()) == tcDBNull);
					switch (dataTypes[i2])
					{
						case SysaVo.ChartFX.DataType.Value:
							((IDataArray)mainData)[series, point] = isNull ? 1e108 : ConvertToDouble(typeCodes[i2], obj);
							// When the provider indexes natively, SeriesIndex and PointIndex
							// columns place each value, so the cursor does not advance.
							if (!autoIndex)
								continue;
							if (useFirstAsKey)
								point++;
							else
								series++;
							continue;
						case SysaVo.ChartFX.DataType.IniValue:
							((IDataArray)iniData)[series, point] = isNull ? 0d : ConvertToDouble(typeCodes[i2], obj);
							continue;
						case SysaVo.ChartFX.DataType.XValue:
							// A single x column shared by several series is copied to every series
							// at the current point, with nulls stored as 0.
							if (xValues == 1 && seriesCount > 1)
							{
								for (xSeries = 0; xSeries < seriesCount; xSeries++)
								{
									((IDataArray)xData)[xSeries, xPoint] = isNull ? 0d : ConvertToDouble(typeCodes[i2], obj);
								}
								continue;
							}
							((IDataArray)xData)[xSeries, xPoint] = isNull ? 1e108 : ConvertToDouble(typeCodes[i2], obj);
							if (!autoIndex)
								continue;
							if (useFirstAsKey)
								xPoint++;
							else
								xSeries++;
							continue;
						case SysaVo.ChartFX.DataType.KeyLabel:
						{
							if (isNull)
								continue;

							string sLabel = ConvertToString(typeCodes[i2], obj, labelAxis);
							if (keyLabels == 1)
								subLabels[row] = sLabel;
							else
							{
								if (sbKeyLabel.Length != 0)
									sbKeyLabel.Append(m_labelSep);
								sbKeyLabel.Append(sLabel);
							}
							continue;
						}
						case SysaVo.ChartFX.DataType.Label:
						{
							if (isNull)
								continue;

							string sLabel = ConvertToString(typeCodes[i2], obj, labelAxis);
							if (labels == 1)
								mainLabels[row] = sLabel;
							else
							{
								if (sbSerLabel.Length != 0)
									sbSerLabel.Append(m_labelSep);
								sbSerLabel.Append(sLabel);
							}
							continue;
						}
						case SysaVo.ChartFX.DataType.SeriesIndex:
							// The column value must already be a boxed int; any other type throws
							// InvalidCastException.
							series = xSeries = (int)obj;
							continue;
						case SysaVo.ChartFX.DataType.PointIndex:
							point = xPoint = row = (int)obj;
							continue;
					}
				}

				// Several label columns are joined with LabelSeparator, for example "East - 2020",
				// and nulls are skipped.
				if (labels > 1)
				{
					mainLabels[row] = sbSerLabel.ToString();
					sbSerLabel.Length = 0;
				}

				if (keyLabels > 1)
				{
					subLabels[row] = sbKeyLabel.ToString();
					sbKeyLabel.Length = 0;
				}

				// Moves to the next row. With YLabels it advances the series and resets the point,
				// and otherwise it does the reverse.
				if (useFirstAsKey)
				{
					series++;
					xSeries++;
					point = xPoint = 0;
				}
				else
				{
					point++;
					xPoint++;
					xSeries = series = 0;
				}

				row++;
			}
			while (dataProvider.MoveNext());

			dataProvider.Position = oldPosition;

			// Series names come from the property display names of value columns. With
			// DynamicProperties, every property is used, re-read after the walk.
			if ((m_dataStyle & DataStyle.ClearLabels) == 0 && ((dataProviderFlags & DataProviderFlags.NativeDesrcibed) != 0))
			{
				int labelIndex = 0;
				serLabelList.Clear();

				bool allProps = false;
				if ((dataProviderFlags & DataProviderFlags.DynamicProperties) != 0)
				{
					props = dataProvider.GetItemProperties();
					allProps = true;
				}

				for (i2 = 0; i2 < props.Count; i2++)
				{
					if (allProps || dataTypes[i2] == SysaVo.ChartFX.DataType.Value)
					{
						serLabelList[labelIndex] = props[i2].DisplayName;
						labelIndex++;
					}
				}
			}

			m_chart.CloseData(DataAccessMode.Values | accessMode);
			if (xValues > 0)
				m_chart.CloseData(DataAccessMode.XValues | accessMode);
			if (iniValues > 0)
				m_chart.CloseData(DataAccessMode.IniValues | accessMode);

			if (m_chart.XAxes != null)
			{
				m_chart.XAxes.ResumeUpdate();
				m_chart.XAxes.Recalculate();
			}
		}
	}

	#region DataTypeCollection

	/// <summary>
	/// Represents a collection of <see cref="DataType"/> objects used internally to determine how
	/// to interpret the incoming data from a data source.
	/// </summary>
	public sealed class DataTypeCollection : ICollection
	{
		ArrayList m_items;

		public DataTypeCollection()
		{
			m_items = new ArrayList();
		}

		/// <summary>
		/// Reading past the end gives Unresolved. Writing past the end pads the gap with
		/// Unresolved (the inferred type), so setting index 3 on an empty collection yields
		/// Unresolved, Unresolved, Unresolved, then the value. Negative writes are ignored.
		/// </summary>
		public DataType this[int n]
		{
			get
			{
				if (n < 0 || n >= m_items.Count)
					return DataType.Unresolved;
				return (DataType)m_items[n];
			}
			set
			{
				if (n < 0)
					return;

				int c = m_items.Count;
				if (n >= c)
					for (int i = c; i <= n; i++)
						m_items.Add(DataType.Unresolved);
				m_items[n] = value;
			}
		}

		#region ICollection Members
		int ICollection.Count
		{
			get
			{
				return m_items.Count;
			}
		}

		void ICollection.CopyTo(Array items, int index)
		{
			m_items.CopyTo(items, index);
		}

		Object ICollection.SyncRoot
		{
			get
			{
				return m_items.SyncRoot;
			}
		}

		bool ICollection.IsSynchronized
		{
			get
			{
				return m_items.IsSynchronized;
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return m_items.GetEnumerator();
		}
		#endregion

		public void CopyTo(DataType[] items, int index)
		{
			m_items.CopyTo(items, index);
		}
	}
	#endregion

	#region DataReaderProvider

	/// <summary>
	/// Forward-only provider. Position and Count always report -1, Current is the reader itself,
	/// and columns come from the schema table.
	/// </summary>
	internal sealed class DataReaderProvider : IDataProvider
	{
		IDataReader m_dataReader;
		int m_rows;

		public DataReaderProvider()
		{
		}

		public DataReaderProvider(IDataReader dataReader)
		{
			m_dataReader = dataReader;
		}

		public IDataReader Reader
		{
			get
			{
				return m_dataReader;
			}
			set
			{
				m_dataReader = value;
			}
		}

		#region IDataProvider Members
		object IDataProvider.Current
		{
			get
			{
				return m_dataReader;
			}
		}

		PropertyDescriptorCollection IDataProvider.GetItemProperties()
		{
			int prop = 0;
			DataTable schemaTable = m_dataReader.GetSchemaTable();
			PropertyDescriptor[] pd = new PropertyDescriptor[schemaTable.Rows.Count];
			foreach (DataRow row in schemaTable.Rows)
			{
				pd[prop] = new ColumnDescriptor((string)row["ColumnName"], prop, (Type)row["DataType"]);
				++prop;
			}
			return new PropertyDescriptorCollection(pd);
		}

		int IDataProvider.Position
		{
			get
			{
				return -1;
			}
			set
			{
			}
		}
		int IDataProvider.Count
		{
			get
			{
				return -1;
			}
		}
		bool IDataProvider.MoveNext()
		{
			// m_rows is counted but never read in this class.
			++m_rows;
			return m_dataReader.Read();
		}

		DataProviderFlags IDataProvider.Flags
		{
			get
			{
				return DataProviderFlags.NativeDesrcibed;
			}
		}
		#endregion
	}

	internal sealed class ColumnDescriptor : TypedDescriptor
	{
		int m_nColumn;

		public ColumnDescriptor(string sName, int nColumn, Type type) : base(sName, type)
		{
			m_nColumn = nColumn;
		}

		#region overrides
		/// <summary>
		/// Expects the IDataReader passed as Current and reads by column ordinal from the row the
		/// reader is on.
		/// </summary>
		public override object GetValue(object obj)
		{
			IDataReader dataReader = (IDataReader)obj;

			return dataReader.GetValue(m_nColumn);
		}
		#endregion
	}
	#endregion

	#region TextProvider

	/// <summary>
	/// Binding component that provides data from a delimited text file
	/// </summary>
	/// <remarks>
	/// <para>
	/// Supports the IDataProvider interface.
	/// </para>
	/// </remarks>
	/// <example>
	/// The following example show how to read data formatted as follows into the chart:
	/// <code>
	/// "Serie1", "Serie2", "Serie3"
	/// 0,0.4,0
	/// 1.2, 0.18, 0.26
	/// 1.8, -0.19, 0.63
	/// 2.7, -0.12, 0.19
	/// 3.9, -0.12, -0.02
	/// 4.3, -0.21, -0.16
	/// 4.7, -0.22, -0.25
	/// 5.6, -0.04, -0.04
	/// </code>
	/// 
	/// <code lang="VB">
	///	Dim tp As New TextProvider("datafile")
	///	acChart1.Data = tp
	///	tp.Close()
	///	tp = Nothing
	/// </code>
	/// </example>
	public class TextProvider : IDataProvider
	{
		TextReader m_tr;
		/// <summary>
		/// Comma and tab are the default delimiters, and each character is a separate delimiter.
		/// </summary>
		char[] m_seps = new char[] { ',', '\t' };
		string m_sBuffer0, m_sBuffer;
		StringBuilder m_sbString;
		string m_sCurrent;
		int m_nColumns;
		bool m_doDescribe;
		char m_cDecimalSep;
		bool m_doFileClose;
		internal System.Globalization.CultureInfo culture;
		internal string dateFormat;
		internal string[] values;

		public TextProvider()
		{
			m_sbString = new StringBuilder();
			m_doDescribe = false;
			m_cDecimalSep = '.';
			// The default culture is fixed to en-US so files parse the same on any machine locale.
			culture = new System.Globalization.CultureInfo("en-US");
		}

		/// <summary>
		/// Initializes a new instance of the <b>TextProvider</b> class and opens the specified file.
		/// </summary>
		public TextProvider(string fileName) : this()
		{
			Open(fileName);
		}

		/// <summary>
		/// Initializes a new instance of the <b>TextProvider</b> class that reads from the specified reader.
		/// </summary>
		public TextProvider(TextReader reader) : this()
		{
			Open(reader);
		}

		/// <summary>
		/// Opens the file to be used as data provider.
		/// </summary>
		/// <param name="fileName">
		/// Fully qualified path name of the file to use.
		/// </param>
		public void Open(string fileName)
		{
			m_tr = File.OpenText(fileName);
			m_doFileClose = true;
		}

		public void Open(TextReader reader)
		{
			m_tr = reader;
			m_doFileClose = false;
		}

		/// <summary>
		/// Closes access to the file opened previously.
		/// </summary>
		public void Close()
		{
			if (m_tr != null)
			{
				m_tr.Close();
				m_tr = null;
			}
		}

		#region IDataProvider Members
		/// <summary>
		/// Splits the buffered line into values. When a line has fewer fields than the header, the
		/// remaining columns are set to null.
		/// </summary>
		object IDataProvider.Current
		{
			get
			{
				ViewFlags dataState;
				int offset = 0;
				int count = m_sBuffer.Length;
				for (int i = 0; i < m_nColumns; i++)
				{
					dataState = this.ParseEntry(m_sBuffer, count, ref offset, false);
					values[i] = m_sCurrent;

					if ((dataState & ViewFlags.Focused) != 0)
					{
						for (i++; i < m_nColumns; i++)
							values[i] = null;
						break;
					}
				}

				return this;
			}
		}

		/// <summary>
		/// Reads the header line and infers columns. It must run before MoveNext, since it primes
		/// m_sBuffer0 and sizes the values array.
		/// </summary>
		PropertyDescriptorCollection IDataProvider.GetItemProperties()
		{
			// determine entry separator(s)
			bool chDescribe = false;
			if (dateFormat == null)
				dateFormat = culture.DateTimeFormat.ShortDatePattern;

			m_sBuffer0 = m_tr.ReadLine();
			// A line that starts with a delimiter marks a leading record-label column. An empty
			// first line throws IndexOutOfRangeException here.
			char firstChar = m_sBuffer0[0];
			foreach (char c in m_seps)
				if (firstChar == c)
				{
					chDescribe = m_doDescribe = true;
					break;
				}
			
			ArrayList items = new ArrayList();
			ViewFlags dataState;
			int col;

			// get columns
			string s = m_sBuffer0;
			int length = s.Length;
			{
				bool chAllStrings = true;

				// skip "record label" if necessary
				int offset = 0;
				col = 0;
				if (chDescribe)
				{
					offset++;
					items.Add(new TextColumnDescriptor(0, "Legend", typeof(string)));
					col++;
				}

				Type valueType;
				while (true)
				{
					dataState = ParseEntry(s, length, ref offset, true);
					valueType = GetEntryType(dataState);

					// A header entry that is blank is named by its column index.
					items.Add(new TextColumnDescriptor(col, (m_sCurrent.Length == 0) ? col.ToString(culture) : m_sCurrent, valueType));
					if (valueType != typeof(string))
						chAllStrings = false;

					if ((dataState & ViewFlags.Focused) != 0)
						break;

					col++;
				}
				m_nColumns = items.Count;
				values = new string[m_nColumns];

				// When the first line is a header, the second line decides each column's type.
				// That line stays buffered in m_sBuffer0 as the first data row.
				if (chAllStrings || m_doDescribe)
				{
					// next entry
					m_sBuffer0 = m_tr.ReadLine();
					s = m_sBuffer0;
					length = s.Length;

					offset = 0;
					col = 0;
					if (chDescribe)
					{
						ParseEntry(s, length, ref offset, true);
						col++;
					}

					// fixup types
					for (; col < m_nColumns; col++)
					{
						dataState = ParseEntry(s, length, ref offset, true);
						valueType = GetEntryType(dataState);

						TextColumnDescriptor ded = (TextColumnDescriptor)items[col];
						TextColumnDescriptor ded2 = new TextColumnDescriptor(col, ded.Name, valueType);
						items[col] = ded2;
					}
					m_doDescribe = true;
				}

				PropertyDescriptor[] propArr = (PropertyDescriptor[])items.ToArray(typeof(PropertyDescriptor));
				return new PropertyDescriptorCollection(propArr);
			}
		}

		int IDataProvider.Position
		{
			get
			{
				return -1;
			}
			set
			{
			}
		}
		int IDataProvider.Count
		{
			get
			{
				return -1;
			}
		}
		/// <summary>
		/// Reads one line ahead. The current row is the line read earlier, and the reader is closed
		/// on the first read past the end only if this provider opened the file.
		/// </summary>
		bool IDataProvider.MoveNext()
		{
			m_sBuffer = m_sBuffer0;
			if (m_sBuffer == null)
			{
				if (m_doFileClose)
				{
					m_tr.Close();
					m_tr = null;
				}
				return false;
			}

			m_sBuffer0 = m_tr.ReadLine();
			return true;
		}

		DataProviderFlags IDataProvider.Flags
		{
			get
			{
				DataProviderFlags dpf = 0;
				if (m_doDescribe)
					dpf |= DataProviderFlags.NativeDesrcibed;
				return dpf;
			}
		}
		#endregion

		/// <summary>
		/// Sets or gets the character used as field separator.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The separator string can contain multiple characters. Each character is
		/// considered a different valid delimiter.
		/// </para>
		/// </remarks>
		public string Separators
		{
			get
			{
				return new string(m_seps);
			}
			set
			{
				m_seps = value.ToCharArray();
			}
		}

		/// <summary>
		/// Sets or gets the date format that the chart will use to automatically detect
		/// and parse date fields.
		/// </summary>
		public string DateFormat
		{
			get
			{
				return dateFormat;
			}
			set
			{
				dateFormat = value;
			}
		}


		/// <summary>
		/// Sets or gets the language and locale that determine how to interpret the numeric
		/// and date data from the file. The default value is "<c>en-US</c>".
		/// </summary>
		public System.Globalization.CultureInfo Culture
		{
			get
			{
				return culture;
			}
			set
			{
				culture = value;
				// Only the first character of the decimal separator is used when classifying
				// numeric entries.
				m_cDecimalSep = culture.NumberFormat.NumberDecimalSeparator[0];
			}
		}

		/// <summary>
		/// Reads one field starting at offset and leaves offset past the delimiter. A backslash
		/// outside quotes escapes the next ", n or t. When doDescribe is set, it returns Enabled
		/// for all-numeric fields and Selected otherwise. Focused means the end of the line was
		/// reached.
		/// </summary>
		ViewFlags ParseEntry(string s, int length, ref int offset, bool doDescribe)
		{
			char c;
			int nextChar = 0;
			bool inQuote = false;
			bool allDoubles = true;
			bool fDone = false;

			ViewFlags dataState = 0;
			bool fMaskQuote = false;
			m_sbString.Length = 0;

			while (!fDone && offset < length)
			{
				c = s[offset];
				bool keepMask = false;
				bool isPlain = false;
				
				switch (c)
				{
					case '\\':
						keepMask = true;
						if (inQuote)
							m_sbString.Append('\\');
						else
						{
							fMaskQuote = !fMaskQuote;
							if (fMaskQuote)
							{
								m_sbString.Append('\\');
								nextChar++;
								allDoubles = false;
							}
						}
						break;
				
					case '"':
						if (fMaskQuote && !inQuote)
							m_sbString[nextChar - 1] = '"';
						else
							inQuote = !inQuote;
						allDoubles = false;
						break;
				
					case 'n':
						if (fMaskQuote)
						{
							m_sbString[nextChar - 1] = '\r';
							m_sbString.Append('\n');
						}
						else
							m_sbString.Append('n');
						nextChar++;
						allDoubles = false;
						break;

					case 't':
						if (fMaskQuote)
							m_sbString[nextChar - 1] = '\t';
						else
							m_sbString.Append('t');
						allDoubles = false;
						break;

					case '\0':
						fDone = true;
						break;

					case '\n':
						isPlain = nextChar != 0;
						break;

					default:
						isPlain = true;
						break;
				}

				if (isPlain)
				{
					bool charOk = true;
					// Only digits, the decimal separator and '-' keep a field numeric. For
					// example, "1e5" is not numeric.
					if (c < '0' || c > '9')
					{
						if (c != m_cDecimalSep && c != '-')
						{
							foreach (char c2 in m_seps)
							{
								if (c == c2)
								{
									// A delimiter inside quotes is kept as text. Outside quotes it
									// ends the field and is not stored.
									charOk = inQuote;
									fDone = !inQuote;
									break;
								}
							}
							if (!fDone)
								allDoubles = false;
						}
					}

					if (charOk)
					{
						m_sbString.Append(c);
						nextChar++;
					}
				}

				if (!keepMask)
					fMaskQuote = false;
				offset++;
			}

			m_sCurrent = m_sbString.ToString();

			if (doDescribe)
			{
				if (allDoubles)
					dataState |= ViewFlags.Enabled;
				else
					dataState |= ViewFlags.Selected;
			}

			if (offset == length)
				dataState |= ViewFlags.Focused;

			return dataState;
		}

		/// <summary>
		/// Non-numeric fields are tried as dates with the exact DateFormat, and anything else is a
		/// string.
		/// </summary>
		Type GetEntryType(ViewFlags dataState)
		{
			if ((dataState & ViewFlags.Enabled) != 0)
				return typeof(double);

			// Check if we can translate it into a date
			try
			{
				DateTime.ParseExact(m_sCurrent, dateFormat, culture);
				return typeof(DateTime);
			}
			catch (FormatException)
			{
			}
			catch (ArgumentNullException)
			{
			}

			return typeof(string);
		}
	}

	internal class TextColumnDescriptor : TypedDescriptor
	{
		int m_nDataEntry;

		public TextColumnDescriptor(int nPos, string sName, Type type) : base(sName, type)
		{
			m_nDataEntry = nPos;
		}

		#region overrides
		public override object GetValue(object obj)
		{
			TextProvider td = (TextProvider)obj;
			string value = td.values[m_nDataEntry];
			
			// Empty fields map to null, which the chart treats as missing.
			if (value == null || value.Length == 0)
				return null;

			object parsedData;
			
			switch (Type.GetTypeCode(m_type))
			{
				case TypeCode.Double:
					try
					{
						// A value that fails to parse is missing too, as in the Int32 and DateTime
						// cases.
						parsedData = Double.Parse(value, td.culture);
					}
					catch
					{
						parsedData = null;
					}
					break;
				case TypeCode.Int32:
					try
					{
						parsedData = Int32.Parse(value, td.culture);
					}
					catch
					{
						parsedData = null;
					}
					break;
				
				case TypeCode.DateTime:
					try
					{
						parsedData = DateTime.ParseExact(value, td.dateFormat, td.culture);
					}
					catch
					{
						parsedData = null;
					}
					break;
				
				default:
					return value;
			}

			return parsedData;
		}
		#endregion
	}
	#endregion
}
