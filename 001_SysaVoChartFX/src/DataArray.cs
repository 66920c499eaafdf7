/*
 * Holds one channel of chart values as a flat double array laid out series by series, each series
 * taking a run of slots the length of the point count. The owning IData object maps a series and
 * point to a slot, grows the data when writes need it, and is told of each new value. ReOrder
 * keeps the overlapping block of old values when the dimensions change. ChartDataObj forwards its
 * two-index indexer to an IDataArray.
 */
using System;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{	    
	/// <summary>Simple Lower-level array.</summary>
	public class DataArray : IDataArrayEx, IDataArray, IPersistable
	{
		IData data;
		double[] m_pValues;
		DataAccessMode mychannel;

		/// <summary>Constructor for Deserialization.</summary>
		public DataArray()
		{
		}

		/// <summary>Creates an array bound to a data object and channel.</summary>
		internal DataArray(IData data, DataAccessMode nChannel, double[] dValues)
		{
			this.data = data;
			m_pValues = dValues;
			mychannel = nChannel;
		}

		#region Implementation of IPersistable

		void IPersistable.Serialize(bool saving, IPersistBase pers)
		{
			// Only the values are persisted. The data object and channel must be set again through
			// DataObj and Channel after reading.
			m_pValues = (double[])pers.Serialize("Data", m_pValues, null, ObjFlags.Array);
		}


		#endregion

		#region Implementation of IDataArray

		public double this[int series, int point]
		{ 
			get 
			{
				// Throws when no values are allocated, for negative indices, or when the data
				// object maps the pair outside the array.
				if (m_pValues == null || series < 0 || point < 0)
					throw new ArgumentOutOfRangeException();

				int di = data.GetDataIndex(series, point);
				if (di >= 0 && di < m_pValues.Length)
					return m_pValues[di];
				throw new ArgumentOutOfRangeException();
			}
			set 
			{
				// Negative indices are ignored without an error.
				if (series < 0 || point < 0)
					return;
					
				int nt = data.GetPointFromIndex(point);
				// The data object may grow here, and a slot is written only when values are
				// already allocated. FitNewValue is told of the value in every case.
				data.AdjustSize(series, nt);
				if (m_pValues != null)
				{
					int di = data.GetDataIndexFromOffset(series, nt);
					m_pValues[di] = value;
				}
				data.FitNewValue(series, nt, mychannel, value);
			}
		}
		public double this[int index]
		{ 
			get 
			{ 
				// Direct flat access: no bounds mapping, and a null array throws.
				return m_pValues[index]; 
			}
			set 
			{ 
				m_pValues[index] = value; 
			}
		}
		public void ReOrder(int series, int points, bool allocHidden)
		{
			int nSeries0, nPoints0;
			int newSeries0;

			double[] pOldArray;
			int i, j;
			int offOld, offNew;

			int cSer = data.Series;
			int cPoin = data.Points;

			// Nothing happens when values exist and the size already matches.
			if (m_pValues != null && cSer == series && cPoin == points)
				return;

			pOldArray = m_pValues;
			AllocArray(series, points, allocHidden);

			if (pOldArray == null)
				return;

			// Only the overlap is copied. From 2 series by 3 points to 3 by 2, two series of two
			// values move, and old offset 3 becomes new offset 2 for the second series. New slots
			// keep their fresh initial value.
			nSeries0 = Math.Min(series, cSer);
			nPoints0 = Math.Min(points, cPoin);

			newSeries0 = 0;
			offOld = offNew = 0;
			for (i= 0; i < nSeries0; i++)
			{
				for (j=0; j < nPoints0; j++)
					m_pValues[newSeries0+j] = pOldArray[offOld+j];
				offOld += cPoin;
				newSeries0 += points;
			}
		}

		void AllocArray(int nSeries, int nPoints, bool bAllocHidden)
		{
			int n = nSeries * nPoints;
			m_pValues = new double[n];
			// When requested, every slot starts at 1e108 instead of zero.
			if (bAllocHidden)
			{
				int i, j;
				int l = 0;
				for (i=0; i < nSeries; i++)
				{
					for (j=0; j < nPoints; j++)
						m_pValues[l++] = 1e108;
				}
			}
		}

		public void ClearData()
		{
			m_pValues = null;
		}

		#endregion

		#region Implementation of IDataArrayEx
		
		/// <summary>A flag indicating whether there is any data in the IDataArray.</summary>
		public bool HasData { get { return m_pValues != null; } }
		/// <summary>IDataObj where the data comes from.</summary>
		public IData DataObj { get {return this.data;} set { this.data = value; } }
		/// <summary>The data channel this array holds.</summary>
		public DataAccessMode Channel { get { return this.mychannel; } set { this.mychannel = value; } }
		#endregion
	}


	/// <summary>For backward compatibility with previous chart versions.</summary>
	public class ChartDataObj 
	{
		internal IDataArray dataArray;
		internal ChartDataObj(IDataArray dataArray)	{ this.dataArray = dataArray; }

		public double this[int series, int point]
		{ 
			get { return dataArray[series, point]; }
			set { dataArray[series, point] = value; }
		}
	}
}
