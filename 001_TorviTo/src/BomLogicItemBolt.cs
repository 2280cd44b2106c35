/*
 * Turns one bolt item into BOM output: calculateQuantities fixes the item and group counts,
 * writeXml writes XML elements, and writeDstv writes DSTV lines. writeDstv first calls
 * fillAttributes, which builds the attribute set and, for DSTV templates, numbers the bolt through
 * a static tracker shared by all items. When the tracker already holds equal bolt data,
 * fillAttributes sets m_bExists, and writeDstv then writes only the A line. Numbering therefore
 * depends on the order in which items are written.
 */
namespace TorviTo
{
	public class BomLogicItemBolt : BomLogicItem
	{
		/// <summary>
		/// Set only by fillAttributes when the tracker already has this bolt; writeDstv reads it to
		/// leave out the S line.
		/// </summary>
		private bool m_bExists;

		public BomLogicItemBolt(LogicItemType nType, BomItem bomItem) : base(nType, bomItem)
		{
			m_bExists = false;
		}

		/// <summary>
		/// An explicit quantity of 0 means none was given, so the counted quantity is used;
		/// otherwise the two are multiplied. Example: explicit 2, quantity 4, main part quantity 3
		/// gives explicit 8, quantity 8, group quantity 24. A second call multiplies again, because
		/// m_nQuantity now holds the product.
		/// </summary>
		public override void calculateQuantities()
		{
			if (m_nExplicitQuantity == 0L)
			{
				m_nExplicitQuantity = m_nQuantity;
			}
			else
			{
				m_nExplicitQuantity *= m_nQuantity;
			}
			m_nQuantity = m_nExplicitQuantity;
			m_nGroupQuantity = m_nQuantity * m_nMainPartQuantity;
		}

		public override void writeXml(ref System.Xml.XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo)
		{
			// The cast throws InvalidCastException unless the wrapped item is a BomBoltItem.
			BomBoltItem myItem = (BomBoltItem) m_myItem;
			writer.WriteElementString("IName", myItem.Name);
			writer.WriteElementString("IClass", myItem.ItemClass);
			writer.WriteElementString("ISet", myItem.SetName);
			writer.WriteElementString("IStandard", myItem.Standard);
			writer.WriteElementString("IScrewName", myItem.NameBolt);
			writer.WriteElementString("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(myItem.Diameter, bomUnits.TrimLastZeros));
			// A length of exactly -1.0 leaves the ILength element out altogether.
			if (myItem.BoltLength != -1.0)
			{
				writer.WriteElementString("ILength", bomUnits.astUnitOfDistance.getDisplayString(myItem.BoltLength, bomUnits.TrimLastZeros));
			}
			writer.WriteElementString("IRadius", bomUnits.astUnitOfDistance.getDisplayString(myItem.Radius, bomUnits.TrimLastZeros));
			writer.WriteElementString("IMaterial", myItem.MaterialName);
			writer.WriteElementString("ICoating", myItem.CoatingName);
			writer.WriteElementString("IAnnotation", myItem.Annotation);
			writer.WriteElementString("IQuantity", m_nQuantity.ToString());
			writer.WriteElementString("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
			// IUnitWeight repeats the value written as IWeight.
			writer.WriteElementString("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("IGlobalQuantity", m_nGroupQuantity.ToString());
			// Indexes 0 to 3 need at least four External entries.
			writer.WriteElementString("IExternal1", m_myItem.External[0]);
			writer.WriteElementString("IExternal2", m_myItem.External[1]);
			writer.WriteElementString("IExternal3", m_myItem.External[2]);
			writer.WriteElementString("IExternal4", m_myItem.External[3]);
			writer.WriteElementString("UpdReqUsedIds", m_myItem.UpdReqUsedIds);
			writer.WriteElementString("IMNumConnOnSite", myItem.AllSiteConnMPs);
			// Template-specific data goes after the fixed elements and before the mapped
			// attributes.
			writeXml_TemplateSpecificData(ref writer, ref bomUnits);
			foreach (System.Collections.Generic.KeyValuePair<string, object> grpItem in m_EvaluatedMappingAttrs.getDictionary())
			{
				string attName = grpItem.Key;
				// '#' not permited in xml names
				attName = attName.Replace("#", "XXX");
				// Mapped attributes become elements named by their keys, so a key "#Ref" is
				// written as the element XXXRef.
				writer.WriteElementString(attName, grpItem.Value.ToString());
			}
		}

		/// <summary>
		/// Appends to the caller's string instead of returning text. Each call adds an optional S
		/// line and then an A line, and each field is preceded by the template separator; with
		/// separator ";" and values "M16" and "60" this gives "\nS;M16;60".
		/// </summary>
		public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate)
		{
			// The flag is reset before fillAttributes because fillAttributes only ever sets it to
			// true.
			m_bExists = false;
			BomLogicAttributeSet attrSet = new BomLogicAttributeSet(parentAttrs);
			// Must run before the flag is read, since this is where tracker numbering happens and
			// m_bExists gets set.
			this.fillAttributes(ref attrSet, ref bomUnits);
			DSCROOTSCOMLib.GenericString strSet;
			// The tokens are built once and reused for every S and A tag below.
			attrSet.FillTokens(out strSet);

			BomBoltItem myItem = (BomBoltItem) m_myItem;
			// Explodable bolts use the BoltE tag parts, whatever their logic type; other bolts use
			// BoltS when the item type is kBoltSite, and Bolt otherwise.
			bool isExpl = myItem.isExplodable();
			if (isExpl)
			{
				// The S line is written only for the first bolt with this data; repeats add just
				// their A line.
				if (!m_bExists)
				{
					writer += "\nS";
					DstvTag[] dstvTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagS_BoltE);
					for (int i=0;i<dstvTags.Length;i++)
					{
						string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvTags[i], _dstvTemplate.PutSpaceForEmptyValues);
						writer += _dstvTemplate.Separator + sItem;
					}
				}
				writer += "\nA";
				DstvTag[] dstvATags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_BoltE);
				for (int i=0;i<dstvATags.Length;i++)
				{
					string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvATags[i], _dstvTemplate.PutSpaceForEmptyValues);
					writer += _dstvTemplate.Separator + sItem;
				}
			}
			else if (this.getType() == LogicItemType.kBoltSite)
			{
				if (!m_bExists)
				{
					writer += "\nS";
					DstvTag[] dstvTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagS_BoltS);
					for (int i=0;i<dstvTags.Length;i++)
					{
						string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvTags[i], _dstvTemplate.PutSpaceForEmptyValues);
 						writer += _dstvTemplate.Separator + sItem;
					}
				}
				writer += "\nA";
				DstvTag[] dstvATags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_BoltS);
				for (int i=0;i<dstvATags.Length;i++)
				{
					string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvATags[i], _dstvTemplate.PutSpaceForEmptyValues);
					writer += _dstvTemplate.Separator + sItem;
				}
			}
			else
			{
				if (!m_bExists)
				{
					writer += "\nS";
					DstvTag[] dstvTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagS_Bolt);
					for (int i=0;i<dstvTags.Length;i++)
					{
						string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvTags[i], _dstvTemplate.PutSpaceForEmptyValues);
						writer += _dstvTemplate.Separator + sItem;
					}
				}
				writer += "\nA";
				DstvTag[] dstvATags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Bolt);
				for (int i=0;i<dstvATags.Length;i++)
				{
					string sItem = attrSet.EvaluateDstvTagItem(ref strSet, ref dstvATags[i], _dstvTemplate.PutSpaceForEmptyValues);
					writer += _dstvTemplate.Separator + sItem;
				}
			}
			// The tokens evaluated for this item are recorded against its source item once both
			// lines are written.
			BomUpdReqUsedObjDataTracker.addTokensFromItem(m_myItem, attrSet.EvaluatedDstvTokens);
		}

		/// <summary>
		/// Fills the common attributes for every template; numbering, order and External values are
		/// added only for DSTV templates.
		/// </summary>
		public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits)
		{
			BomBoltItem myItem = (BomBoltItem) m_myItem;

			attrSet.AddAttr("IName", myItem.Name);
			attrSet.AddAttr("IClass", myItem.ItemClass);
			attrSet.AddAttr("ISet", myItem.SetName);
			attrSet.AddAttr("IStandard", myItem.Standard);
			attrSet.AddAttr("IScrewName", myItem.NameBolt);
			attrSet.AddAttr("IDiameter", bomUnits.astUnitOfDistance.getDisplayString(myItem.Diameter, bomUnits.TrimLastZeros));
			bomUnits.astUnitOfDistance.getDisplayString(myItem.BoltLength, bomUnits.TrimLastZeros);
			attrSet.AddAttr("ILength", bomUnits.astUnitOfDistance.getDisplayString(myItem.BoltLength, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IRadius", bomUnits.astUnitOfDistance.getDisplayString(myItem.Radius, bomUnits.TrimLastZeros));
			// IQuantity and IGlobalQuantity are added as numbers, while the other values are
			// formatted strings.
			attrSet.AddAttr("IQuantity", m_nQuantity);
			attrSet.AddAttr("IWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("ITotalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("ITotalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IUnitWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IUnitExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfExactWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IGlobalWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IGlobalExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfGroupExactWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IGlobalQuantity", m_nGroupQuantity);

			if (BomModelExtractRepr.IsDstvTemplate())
			{
				BomDstvGlobalItemTracker.BoltData boltData;

				// nNumber stays 0 while looking up; a bolt number is stored in it only when a new
				// entry is added.
				boltData.dBoltLength = myItem.BoltLength;
				boltData.sStandard = myItem.Standard;
				boltData.sSetName = myItem.SetName;
				boltData.dDiameter = myItem.Diameter;
				boltData.sExternal1 = myItem.External[0];
				boltData.sExternal3 = myItem.External[2];
				boltData.nNumber = 0;

				// Site bolts and shop bolts keep separate counters and lists, so the same number
				// can appear in both sequences.
				if (!myItem.ShopBolt)
				{
					long siteNumber = BomDstvGlobalItemTracker.IsBoltSiteUsed(boltData);
					// -1 means the tracker has no equal entry. Example: BoltSiteNumber is 3, so
					// this bolt becomes 4 and is stored with nNumber 4; a later equal site bolt
					// gets 4 back and sets m_bExists.
					if (siteNumber == -1)
					{
						BomDstvGlobalItemTracker.BoltSiteNumber = BomDstvGlobalItemTracker.BoltSiteNumber + 1;
						siteNumber = BomDstvGlobalItemTracker.BoltSiteNumber;
						boltData.nNumber = siteNumber;
						BomDstvGlobalItemTracker.AddUsedBoltSite(boltData);
					}
					else
					{
						m_bExists = true;
					}
					// INum and IPNum always carry the same value.
					attrSet.AddAttr("IOrder", m_nDstvItemOrder.ToString());
					attrSet.AddAttr("INum", siteNumber.ToString());
					attrSet.AddAttr("IPNum", siteNumber.ToString());
		        }
				else
				{
					long boltNumber = BomDstvGlobalItemTracker.IsBoltUsed(boltData);
					if (boltNumber == -1)
					{
						BomDstvGlobalItemTracker.BoltNumber = BomDstvGlobalItemTracker.BoltNumber + 1;
						boltNumber = BomDstvGlobalItemTracker.BoltNumber;
						boltData.nNumber = boltNumber;
						BomDstvGlobalItemTracker.AddUsedBolt(boltData);
					}
					else
					{
						m_bExists = true;
					}
					attrSet.AddAttr("IOrder", m_nDstvItemOrder.ToString());
					attrSet.AddAttr("INum", boltNumber.ToString());
					attrSet.AddAttr("IPNum", boltNumber.ToString());
				}
				attrSet.AddAttr("IExternal1", myItem.External[0]);
				attrSet.AddAttr("IExternal2", myItem.External[1]);
				attrSet.AddAttr("IExternal3", myItem.External[2]);
				attrSet.AddAttr("IExternal4", myItem.External[3]);
            }
		}
	}
}
