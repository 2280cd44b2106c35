/*
 * Top-level group that owns a header object and hands header output to it. calculateValues lets
 * the base class total the tree, then copies weights, amounts, paint, main amount and bolt count
 * into the header. XML and DSTV attribute writing go entirely through the header. setHeader must
 * be called before calculateValues or either write method, since m_MyHeader is null until then.
 */
using System;
using System.Xml;
using System.Windows.Forms;
using DSCROOTSCOMLib;

namespace TorviTo
{
	/// <summary>
	/// Summary description for BomLogicGroupTop.
	/// </summary>
	public class BomLogicGroupTop : BomLogicGroup
	{
		public BomLogicGroupTop(LogicGroupType nType) : base(nType)
		{
		}
		public void setHeader(BomHeader header)
		{
			this.m_MyHeader = new BomLogicHeader(header);
		}

		public override void calculateValues()
		{
			base.calculateValues();
			// This must follow base.calculateValues so the header receives the freshly computed
			// totals, not stale ones.
			this.m_MyHeader.setValues(m_dfTotalWeight, m_dfTotalExactWeight,
				m_nTotalAmount, this.m_dfTotalPaint, this.m_mainAmount, this.m_nAmountBolts);
		}

		public override void writeGroupAttributes(ref System.Xml.XmlTextWriter writer, 
			ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			this.m_MyHeader.writeXml(ref writer, ref bomUnits, ref ParentInfo);
		}
		public override void writeGroupAttributesDstv(ref String writer, ref BomUnits bomUnits, 
			ref BomDstvTemplate _dstvTemplate)
		{
			this.m_MyHeader.writeDstv(ref writer, ref bomUnits, ref _dstvTemplate);
		}

		private BomLogicHeader m_MyHeader;
	}
}
