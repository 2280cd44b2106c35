/*
 * Keeps a rectangular bolt group as two distance arrays, one per direction, each one slot longer
 * than its bolt count. The first slot is the top or left edge distance, the last is the bottom or
 * right edge distance, and the slots between are the spacings between neighbouring bolt lines. The
 * edge, spacing and length properties read or write those slots, and the hole is built once in the
 * constructor from the diameter.
 */
using System;

namespace EC3JointDesign
{
	/// <summary>
	/// A rectangular pattern of bolts: rows (nv) and columns (nh) with their edge distances and spacings.
	/// </summary>
	public class RectangularBoltPattern
	{
		private DesignSystem m_DesignSystem;
		private BoltHole m_Hole;
		private int m_nRows;
		private int m_nColumns;
		private double[] m_IntermedDistRows;
		private double[] m_IntermedDistCols;
		private double m_dfBoltDiameter;

		public RectangularBoltPattern(DesignSystem _DesignSystem, int Rows, int Columns, double dDiameter, int nNoConnObjs)
		{
			m_DesignSystem = _DesignSystem;
			m_nRows = Rows;
			m_nColumns = Columns;
			// Rows+1 slots hold the two edge distances plus Rows-1 spacings, so 3 rows give [evT,
			// s1, s2, evB].
			m_IntermedDistRows = new double[Rows+1];
			m_IntermedDistCols = new double[Columns+1];
			
			m_dfBoltDiameter = dDiameter;
			m_Hole = new BoltHole(_DesignSystem, dDiameter, nNoConnObjs);
		}

		public int nv
		{
			get{return m_nRows;}
			set{m_nRows = value;}
		}
		public int nh
		{
			get{return m_nColumns;}
			set{m_nColumns = value;}
		}
		public double[] IntermedDistCols
		{
			get{return m_IntermedDistCols;}
			set{m_IntermedDistCols = value;}
		}
		public double[] IntermedDistRows
		{
			get{return m_IntermedDistRows;}
			set{m_IntermedDistRows = value;}
		}
		public double BoltDiameter
		{
			get{return m_dfBoltDiameter;}
			set{m_dfBoltDiameter = value;}
		}
		public double evT
		{
			get{return m_IntermedDistRows[0];}
			set{m_IntermedDistRows[0] = value;}
		}
		public double evB
		{
			get{return m_IntermedDistRows[m_IntermedDistRows.Length-1];}
			set{m_IntermedDistRows[m_IntermedDistRows.Length-1] = value;}
		}
		public double ehL
		{
			get{return m_IntermedDistCols[0];}
			set{m_IntermedDistCols[0] = value;}
		}
		public double ehR
		{
			get{return m_IntermedDistCols[m_IntermedDistCols.Length-1];}
			set{m_IntermedDistCols[m_IntermedDistCols.Length-1] = value;}
		}
		public double sh
		{
			get
			{
				double dfValue = 0.0;
				// A spacing exists only with two or more columns; only slot 1 is returned, even
				// when later spacings differ.
				if(m_IntermedDistCols.Length > 2)
				{
					dfValue = m_IntermedDistCols[1];
				}
				return dfValue;
			}
		}
		public double sv
		{
			get
			{
				double dfValue = 0.0;
				if(m_IntermedDistRows.Length > 2)
				{
					dfValue = m_IntermedDistRows[1];
				}
				return dfValue;
			}
		}
		public double HorizLength
		{
			get
			{
				double dfLength = 0.0;
				int i;
				// Sums spacings only, not edge distances.
				for(i = 1;i < nh;i++)
				{
					// With 3 columns the slots are [ehL, s1, s2, ehR] and the loop adds s1 + s2;
					// it counts by nh, not the array length.
					dfLength += m_IntermedDistCols[i];
				}
				return dfLength;
			}
		}
		public double VertLength
		{
			get
			{
				double dfLength = 0.0;
				int i;
				// Same rule as HorizLength, counted by nv, so a single row gives 0.
				for(i = 1;i < nv;i++)
				{
					dfLength += m_IntermedDistRows[i];
				}
				return dfLength;
			}
		}
		public BoltHole Hole
		{
			get{return m_Hole;}
		}
	}
}
