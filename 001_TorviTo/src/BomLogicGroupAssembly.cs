/*
 * Represents an assembly node of the BOM logic tree: it supplies assembly-level attributes
 * (weights, paint, amounts, price, name), evaluates template mapping expressions against them, and
 * writes its child groups to the XML report and to DSTV text. evaluateTokens must run before
 * writeXml for mapped tokens to appear, since writeGroupAttributes only emits what evaluation
 * stored in m_EvaluatedMappingAttrs. Child items take part in evaluation but are not written by
 * this class.
 */
using System;
using System.Collections.Generic;
using DSCROOTSCOMLib;
using System.Windows.Forms;
using System.Xml;

namespace TorviTo
{
	public class BomLogicGroupAssembly:BomLogicGroup
	{
		string				    m_assemblyName;
		BomLogicAttributeSet    m_EvaluatedMappingAttrs;
        /// <summary>
        /// Only stored and returned by the property below; nothing here reads it.
        /// </summary>
        bool bXslContainsSingleparts;

		public BomLogicGroupAssembly(LogicGroupType nType) : base(nType) {
			m_EvaluatedMappingAttrs=new BomLogicAttributeSet();
            bXslContainsSingleparts = false;
		}
		public string   AssemblyName	{ get{ return m_assemblyName;} set {m_assemblyName=value;}}
        public bool bGetSetXslContainsSingleparts
        { 
            get 
            { 
                return bXslContainsSingleparts; 
            }
            set { bXslContainsSingleparts=value; }
        }
		
		/// <summary>
		/// Shared by fillAttributes and writeDstv; MAAmount and MAPrice go in as raw values, while
		/// writeGroupAttributes writes them through ToString.
		/// </summary>
		private void addAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits) {
			attrSet.AddAttr("MAssembly", m_assemblyName);
			attrSet.AddAttr("MAWeight",		bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("MAExactWeight",	bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("MAPaint",		bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint, bomUnits.TrimLastZeros));
			attrSet.AddAttr("MAAmount", m_nUnitAmount);
			attrSet.AddAttr("MAMainAmount", m_mainAmount.ToString());
			attrSet.AddAttr("MAPrice", m_dfUnitPrice);
			attrSet.AddAttr("MTOC", m_assemblyName);
			attrSet.AddAttr("MGroup", m_assemblyName);
        }

		public virtual void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits) {
			addAttributes(ref attrSet, ref bomUnits);
			BomDbAccess.FillEmptyTokens(ref attrSet, false);
		}

		/// <summary>
		/// A null mappingList returns before children are visited. For each mapping name the
		/// expression comes from FindMappingValue(name, 1), runs through tokens.create, and its
		/// result is read back from vscript.text; a name is stored only when an expression exists
		/// and no SystemException was thrown, so failures leave no entry. Child items and groups
		/// are then evaluated with the same list.
		/// </summary>
		public override void evaluateTokens(string[] mappingList, ref BomUnits bomUnits) {
			if (mappingList == null) return;

			BomLogicAttributeSet evaluationAttrs=new BomLogicAttributeSet();

			fillAttributes(ref evaluationAttrs, ref bomUnits);

			GenericString tokens;
			evaluationAttrs.FillTokens(out tokens);
			for (int i = 0; i < mappingList.Length; i++) {
				int bCompileSucceeded = 0;
				object oValue = null;
				string exprToEvaluate = TemplateMapping.FindMappingValue(mappingList[i], 1);
				if (exprToEvaluate != null) {
					StringWrap vscript = new StringWrapClass();
					vscript.text = exprToEvaluate;
					try {
						tokens.create(vscript);
						oValue = vscript.text;
						bCompileSucceeded = 1;
					}
					catch (System.SystemException) {
						// ignore the error, do not add the token
					}
				}
				if (1 == bCompileSucceeded) m_EvaluatedMappingAttrs.AddAttr(mappingList[i], oValue);
			}
			for (int i = 0; i < childItems.Count; i++)
				((BomLogicItem)childItems[i]).evaluateTokens(mappingList, ref bomUnits);
			for (int i = 0; i < childGroups.Count; i++)
				((BomLogicGroup)childGroups[i]).evaluateTokens(mappingList, ref bomUnits);
		}

		public override void writeGroupAttributes (ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo) {
			writer.WriteElementString("MAssembly", m_assemblyName);
			writer.WriteElementString("MAWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MAExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_dfTotalExactWeight, bomUnits.TrimLastZeros));
			writer.WriteElementString("MAPaint", bomUnits.astUnitOfArea.getDisplayString(m_dfUnitPaint, bomUnits.TrimLastZeros));
			writer.WriteElementString("MAAmount", m_nUnitAmount.ToString());
            writer.WriteElementString("MAMainAmount", m_mainAmount.ToString());
			writer.WriteElementString("MAPrice", m_dfUnitPrice.ToString());
			writer.WriteElementString("MGroup", m_assemblyName);
			writer.WriteElementString("MClass", m_assemblyName);
			writer.WriteElementString("MName", m_assemblyName);
			writer.WriteElementString("MTOC", m_assemblyName);
			// Add the mapped tokens
			KeyValuePair<string, object>	entryMappingPairValue;
			string MappingTokenName;
			foreach (System.Collections.Generic.KeyValuePair<string, object> keyValue in m_EvaluatedMappingAttrs.getDictionary()) {
				entryMappingPairValue = (KeyValuePair<String, Object>)keyValue;
				// '#' is not allowed in an XML element name, so a token such as "Pos#1" is written
				// as "PosXXX1".
				MappingTokenName = entryMappingPairValue.Key.Replace("#", "XXX");
                writer.WriteElementString(MappingTokenName, entryMappingPairValue.Value.ToString());
            }
		}

		public override void writeXml (ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo) {
			// An assembly with neither groups nor items writes nothing, not even an empty element.
			if (childGroups.Count == 0 && childItems.Count == 0) return;

			// The open here and the close after the loop test the same condition, so the element
			// stays balanced as long as isAssemblyLevelPresent gives the same answer both times.
			if (BomModelExtractRepr.isAssemblyLevelPresent()) {
				writer.WriteStartElement(m_strNameForXml);	// <Assembly>
				writeGroupAttributes(ref writer, ref bomUnits, ref ParentInfo);
			}
			// Only child groups are written, each wrapped in its own item element.
			for (int i = 0; i < childGroups.Count; i++) {
                writer.WriteStartElement("item");
  				((BomLogicGroup)childGroups[i]).writeXml(ref writer, ref bomUnits, ref ParentInfo);
                writer.WriteEndElement();
            }
			if (BomModelExtractRepr.isAssemblyLevelPresent()) writer.WriteEndElement();	// </Assembly>
		}

		/// <summary>
		/// Builds a set from parentAttrs plus the assembly attributes and passes it to each child
		/// group; it calls addAttributes, not fillAttributes, so FillEmptyTokens is not applied at
		/// this level, and child items are not visited.
		/// </summary>
		public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate) {
			BomLogicAttributeSet dstvAttrSet=new BomLogicAttributeSet(parentAttrs);

			addAttributes(ref dstvAttrSet, ref bomUnits);

			// Iterate over its child groups
			for (int i = 0; i < childGroups.Count; i++)
				((BomLogicGroup)childGroups[i]).writeDstv(ref writer, dstvAttrSet, ref bomUnits, ref _dstvTemplate);
		}
	}
}
