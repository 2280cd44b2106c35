namespace TorviTo
{
	using System.Data.OleDb;
	using System.Data.SqlClient;
	using System.Xml;
	using Microsoft.Win32;
	using DSCROOTSCOMLib;
	using System.Windows.Forms;

	/// <summary>
	/// Article entry in the report; totals are collected in its own summary and then added to the
	/// parent.
	/// </summary>
	internal class BomArticleItem : BomItem
	{
		public BomArticleItem()
			:base()
		{
			m_nType = eSteelObjects.kArticle;
			External = new string[4];
		}

		/// <summary>
		/// Reads from XML through the base constructor; External is only set up by the default
		/// constructor.
		/// </summary>
		public BomArticleItem(XmlNode XmlSrc, long mainPartQuantity, BomMainPart _MainPart)
			: base(XmlSrc, mainPartQuantity, _MainPart)
		{
			m_nType = eSteelObjects.kArticle;
		}

		public BomArticleItem(BomArticleItem src) : base(src) { }
			public override void WriteXml(ref XmlTextWriter writer, ref BomUnits bomUnits, bool isStructured, ref LogicSummaryInfo ParentInfo)
		{
			LogicSummaryInfo ArticleInfo = new LogicSummaryInfo();

			base.WriteXml(ref writer, ref bomUnits, isStructured, ref ArticleInfo);
			ParentInfo.AddValuesFrom(ArticleInfo);
		}
	}

	/// <summary>
	/// Group for a compound beam, whose child totals are spread over the beam's explicit quantity.
	/// </summary>
	public class BomLogicGroupCompoundBeam : BomLogicGroup
	{
		private BomCompoundBeamItem m_myItem;

		/*Ctor*/
		public BomLogicGroupCompoundBeam(LogicGroupType nType) : base(nType) { }

		public BomCompoundBeamItem CompoundBeam
		{
			get { return m_myItem; }
			set { m_myItem = value;}
		}

		/// <summary>
		/// Requires CompoundBeam to be set; unit values divide by ExplicitQuantity, so for example
		/// a total weight of 120 with quantity 3 adds 40 to the unit weight. An ExplicitQuantity of
		/// 0 makes the integer case throw and the double case give infinity.
		/// </summary>
		public override void addChildrenValues()
		{
			for (int i = 0; i < childItems.Count; i++)
			{
				BomLogicItem childItem = (BomLogicItem)childItems[i];

				m_dfUnitWeight  += (childItem.m_dfTotalWeight / m_myItem.ExplicitQuantity);
				m_dfUnitExactWeight += (childItem.m_dfTotalExactWeight / m_myItem.ExplicitQuantity);
				m_dfUnitPaint	+= (childItem.m_dfTotalPaint / m_myItem.ExplicitQuantity);
				m_dfUnitPrice		+= (childItem.m_dfTotalPrice / m_myItem.ExplicitQuantity);
				m_nUnitAmount		+= childItem.m_nQuantity;
				m_dfTotalWeight += childItem.m_dfGroupWeight;
				m_dfTotalExactWeight += childItem.m_dfGroupExactWeight;
				m_dfTotalPaint	+= childItem.m_dfGroupPaint;
				m_dfTotalPrice	+= childItem.m_dfGroupPrice;
				m_nTotalAmount	+= childItem.m_nGroupQuantity;
				m_SLength			+= childItem.m_GroupLength;
				m_SArea				+= childItem.m_GroupArea;
				m_SSawLength  += childItem.m_GroupSawLength;
			}
		}

		/// <summary>
		/// Children are scaled by the beam quantity before the base calculation, so calling this
		/// twice multiplies again.
		/// </summary>
		public override void calculateQuantitiesForItems()
		{
			for (int i = 0; i < childItems.Count; i++)
			{
				BomLogicItem childItem = (BomLogicItem)childItems[i];

				childItem.m_nMainPartQuantity *= m_myItem.ExplicitQuantity;
			}

			base.calculateQuantitiesForItems();
		}

		/// <summary>
		/// Overridden empty so that compound beam groups keep all their items.
		/// </summary>
		public override void removeUnnecessaryItems()
		{
		}

		public override void writeGroupAttributes(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			writer.WriteElementString("MName",			m_strClassName);//name of group
			writer.WriteElementString("MNote","");//string

			//send special attributes<
			writer.WriteElementString("MId",			m_myItem.MainPartId);//Plant/project name (ppNum_PlantName_ProjectName) 
			writer.WriteElementString("MGroup",		m_myItem.Id);
			writer.WriteElementString("MClass",		m_strClassName);//textual describtion of item
			string mStr = m_myItem.Num;
			mStr += "-";
			mStr += m_strClassName;
			writer.WriteElementString("MTOC",		mStr);
			writer.WriteElementString("MNum",     m_myItem.Num);//item position number on the drawing
			//send special attributes>

			long u = m_myItem.ExplicitQuantity * m_myItem.m_mainPartQuantity;
			writer.WriteElementString("MQuantity",		u.ToString());//quantity of items in group

			writer.WriteElementString("MUnitWeight",bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitWeight, bomUnits.TrimLastZeros));//unit weight of items in group formated according to valid flags
			writer.WriteElementString("MUnitExactWeight",bomUnits.astUnitOfWeight.getDisplayString(m_dfUnitExactWeight, bomUnits.TrimLastZeros));//unit weight of items in group formated according to valid flags
			writer.WriteElementString("MUnitPaint",bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint, bomUnits.TrimLastZeros));//unit area of items in group formated according to valid flags
			writer.WriteElementString("MUnitAmount",	m_nUnitAmount.ToString());//quantity of sub-parts in items in group

			writer.WriteElementString("MTotalWeight",     bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));//total weight of items in group formated according to valid flags
			writer.WriteElementString("MTotalExactWeight",     bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));//total weight of items in group formated according to valid flags
			writer.WriteElementString("MTotalPaint",      bomUnits.astUnitOfArea.getDisplayString(m_dfTotalPaint, bomUnits.TrimLastZeros));//total area of items in group formated according to valid flags
			writer.WriteElementString("MTotalAmount",	    m_nTotalAmount.ToString());//total quantity of sub-part in group

			// Prices use plain ToString without unit formatting or zero trimming.
			writer.WriteElementString("MUnitPrice",	      m_dfUnitPrice.ToString());
			writer.WriteElementString("MTotalPrice",	    m_dfTotalPrice.ToString());
		}
	}
}
