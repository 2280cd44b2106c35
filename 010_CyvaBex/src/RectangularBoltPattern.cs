/*
 * Describes a rectangular grid of bolts through two distance arrays, one for rows and one for
 * columns. Each array holds an edge distance at both ends and the spacings between neighbouring
 * bolts in the entries between them. The edge, spacing and length properties read these arrays
 * directly. MinSpacing and MaxSpacing scan the inner entries of both arrays unless a non-negative
 * override has been set.
 */
using System;

namespace CyvaBex
{
	public class RectangularBoltPattern
	{
		private DesignSystem m_DesignSystem;
		private BoltHole m_Hole;
		private int m_nRows;
		private int m_nColumns;
		/// <summary>
		/// Has Rows+1 entries: index 0 is evT, the last index is evB, and entries 1 to Rows-1 are
		/// the gaps between adjacent rows. For example, 3 rows give [evT, s1, s2, evB].
		/// </summary>
		private double[] m_IntermedDistRows;
		private double[] m_IntermedDistCols;
		private double m_dfBoltDiameter;
		private double m_dfMinSpacing;
		private double m_dfMaxSpacing;
		/// <summary>
		/// When true, MinSpacing and MaxSpacing skip the row entry at index Length/2. For Rows=4
		/// the length is 5, so index 2 (the gap between rows 2 and 3) is skipped.
		/// </summary>
		private bool m_bIgnoreRowsMiddleSpacing;
		private bool m_bIgnoreColsMiddleSpacing;

		public RectangularBoltPattern(DesignSystem _DesignSystem, int Rows, int Columns, double dDiameter, int nNoConnObjs)
		{
			m_bIgnoreRowsMiddleSpacing = false;
			m_bIgnoreColsMiddleSpacing = false;
			m_DesignSystem = _DesignSystem;
			m_nRows = Rows;
			m_nColumns = Columns;
			m_IntermedDistRows = new double[Rows+1];
			m_IntermedDistCols = new double[Columns+1];
			
			m_dfBoltDiameter = dDiameter;
			m_Hole = new BoltHole(_DesignSystem, dDiameter, nNoConnObjs);
			
			// A value of -1 means no override is set. While it stays negative, the getters compute
			// spacing from the arrays, and any value of zero or more set through the setter is
			// returned as is.
			m_dfMinSpacing = -1.0;
			m_dfMaxSpacing = -1.0;
		}
		
		/// <summary>
		/// An empty pattern (no rows, no columns), for connections that have no bolts.
		/// </summary>
		public RectangularBoltPattern(DesignSystem _DesignSystem) : this(_DesignSystem, 0, 0, 0.0, 1)
		{
		}

		/// <summary>
		/// Note that the column flag comes before the row flag in the parameter list, the opposite
		/// of the field order.
		/// </summary>
		public RectangularBoltPattern(DesignSystem _DesignSystem, int Rows, int Columns, double dDiameter, int nNoConnObjs,bool bIgnoreColsMiddleSpacing,bool bIgnoreRowsMiddleSpacing)
		{
			m_bIgnoreRowsMiddleSpacing = bIgnoreRowsMiddleSpacing;
			m_bIgnoreColsMiddleSpacing = bIgnoreColsMiddleSpacing;
			m_DesignSystem = _DesignSystem;
			m_nRows = Rows;
			m_nColumns = Columns;
			m_IntermedDistRows = new double[Rows+1];
			m_IntermedDistCols = new double[Columns+1];
			
			m_dfBoltDiameter = dDiameter;
			m_Hole = new BoltHole(_DesignSystem, dDiameter, nNoConnObjs);
			
			m_dfMinSpacing = -1.0;
			m_dfMaxSpacing = -1.0;
		}	
		/// <summary>
		/// Setting this does not resize m_IntermedDistRows, while VertLength loops up to this
		/// count.
		/// </summary>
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
		/// <summary>
		/// Returns the first column gap, or 0 when there is only one column and the array holds
		/// just the two edge distances.
		/// </summary>
		public double sh
		{
			get
			{
				double dfValue = 0.0;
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
		/// <summary>
		/// Sums entries 1 to nh-1, which are the spacings only, without either edge distance. For
		/// example, 3 columns with gaps 70 and 80 give 150, and a single column gives 0.
		/// </summary>
		public double HorizLength
		{
			get
			{
				double dfLength = 0.0;
				int i;
				for(i = 1;i < nh;i++)
				{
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

		public double MinSpacing
		{
			get 
			{
				bool bSpacingIsSet = false;
				double dfDistValue = 0.0;

				// Entries at or below 1e-6 count as zero and are skipped. If no entry qualifies, 0
				// is returned. For example, rows [30,70,0,70,30] give 70.
				if (m_dfMinSpacing < 0.0)
				{
					for (int i=1; i<IntermedDistRows.Length-1; i++)
					{
						if (IntermedDistRows[i] > 0.000001)
						{
							if ((!m_bIgnoreRowsMiddleSpacing)||(i != (IntermedDistRows.Length / 2)))
							{
								if (bSpacingIsSet)
								{
									dfDistValue = Math.Min(dfDistValue, IntermedDistRows[i]);
								}
								else
								{
									dfDistValue = IntermedDistRows[i];
									bSpacingIsSet = true;
								}
							}
						}
					}
					// Rows and columns share one running minimum, so the result is the smallest
					// gap in either direction.
					for (int i=1; i<IntermedDistCols.Length-1; i++)
					{
						if (IntermedDistCols[i] > 0.000001)
						{
							if ((!m_bIgnoreColsMiddleSpacing)||(i != (IntermedDistCols.Length / 2)))
							{
								if (bSpacingIsSet)
								{
									dfDistValue = Math.Min(dfDistValue, IntermedDistCols[i]);
								}
								else
								{
									dfDistValue = IntermedDistCols[i];
									bSpacingIsSet = true;
								}
							}
						}
					}
				}
				else
				{
					// set from external value
					dfDistValue = m_dfMinSpacing;
				}
				
				return dfDistValue;
			}
			set {m_dfMinSpacing = value;}
		}
		public double MaxSpacing
		{
			get 
			{
				bool bSpacingIsSet = false;
				double dfDistValue = 0;

				// Unlike MinSpacing, near-zero entries are not filtered here. They only decide the
				// result when nothing larger is present, and with no inner entries the result is
				// 0.
				if (m_dfMaxSpacing < 0.0)
				{
					for (int i=1; i<IntermedDistRows.Length-1; i++)
					{
						if ((!m_bIgnoreRowsMiddleSpacing)||(i != (IntermedDistRows.Length / 2)))
						{
							if (bSpacingIsSet)
							{
								dfDistValue = Math.Max(dfDistValue, IntermedDistRows[i]);
							}
							else
							{
								dfDistValue = IntermedDistRows[i];
								bSpacingIsSet = true;
							}
						}
					}
					for (int i=1; i<IntermedDistCols.Length-1; i++)
					{
						if ((!m_bIgnoreColsMiddleSpacing)||(i != (IntermedDistCols.Length / 2)))
						{
							if (bSpacingIsSet)
							{
								dfDistValue = Math.Max(dfDistValue, IntermedDistCols[i]);
							}
							else
							{
								dfDistValue = IntermedDistCols[i];
								bSpacingIsSet = true;
							}
						}
					}
				}
				else
				{
					// set from external value
					dfDistValue = m_dfMaxSpacing;
				}
				
				return dfDistValue;
			}
			set {m_dfMaxSpacing = value;}
		}

	}
}
