/*
 * Wraps a plate BOM item for the logic tree and adds its thickness, width, both areas and contour
 * length to the XML report, to the attribute set used for token evaluation, and to DSTV output
 * lines. Each path first lets the base class do its part, then appends the plate values as display
 * strings in the distance or area unit.
 */
using DSCROOTSCOMLib;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Xml;

namespace TorviTo
{
	public class BomLogicItemPlate : BomLogicItem
	{
		/// <summary>
		/// The wrapped item must be a BomPlateItem or the cast throws; m_area takes Area1.
		/// </summary>
		public BomLogicItemPlate(LogicItemType nType, BomItem bomItem):base(nType, bomItem) {
			BomPlateItem item = (BomPlateItem)m_myItem;
			m_area = item.Area1;
		}

		public override void writeXml(ref XmlTextWriter writer, ref BomUnits bomUnits, ref LogicSummaryInfo ParentInfo) {
 			
 			// Base elements come first, so the plate elements follow them in the same enclosing
 			// element; ParentInfo is only passed to the base.
 			base.writeXml(ref writer, ref bomUnits, ref ParentInfo);
		
			BomPlateItem item = (BomPlateItem)m_myItem;
			writer.WriteElementString("IThick", bomUnits.astUnitOfDistance.getDisplayString(item.Thickness, bomUnits.TrimLastZeros));
			writer.WriteElementString("IThickness", bomUnits.astUnitOfDistance.getDisplayString(item.Thickness, bomUnits.TrimLastZeros));
			writer.WriteElementString("IWidth", bomUnits.astUnitOfDistance.getDisplayString(item.Width, bomUnits.TrimLastZeros));
			writer.WriteElementString("IArea1", bomUnits.astUnitOfArea.getDisplayString(item.Area1, bomUnits.TrimLastZeros));
			writer.WriteElementString("IArea2", bomUnits.astUnitOfArea.getDisplayString(item.Area2, bomUnits.TrimLastZeros));
			writer.WriteElementString("IContourLength", bomUnits.astUnitOfDistance.getDisplayString(item.ContourLength, bomUnits.TrimLastZeros));
		}

			
		/// <summary>
		/// Appends DSTV lines to writer. A main part gets an H line, other parts a W line and an A
		/// line, and an N line follows the H or W line when an NC file name is set.
		/// </summary>
		public override void writeDstv(ref string writer, BomLogicAttributeSet parentAttrs, ref BomUnits bomUnits, ref BomDstvTemplate _dstvTemplate) {

			BomLogicAttributeSet dstvAttrSet=new BomLogicAttributeSet(parentAttrs);

			// Tokens are built once from the filled set and reused for every tag on the H, W, N
			// and A lines.
			fillAttributes(ref dstvAttrSet, ref bomUnits);

			GenericString tokens;
			dstvAttrSet.FillTokens(out tokens);

			if (m_myItem.IsMainPart) {
				DstvTag[] mainPlateTags=_dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagH_Plate);
			
				// Each value is preceded by the separator: with separator ";" and tags giving "P1"
				// and "12", this appends "\nH;P1;12".
				writer += "\nH";
				for (int i = 0; i < mainPlateTags.Length; i++) {
					string part=dstvAttrSet.EvaluateDstvTagItem(ref tokens, ref mainPlateTags[i], _dstvTemplate.PutSpaceForEmptyValues);
					writer += _dstvTemplate.Separator + part;
				}

				if (!string.IsNullOrEmpty(m_myItem.NCFile)) {
					// There is no plate N slot in eDstvTemplatePart, so both branches use the beam
					// N tags.
					DstvTag[] mainPlateNCTags=_dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
					writer += "\nN";
					for (int i = 0; i < mainPlateNCTags.Length; i++) {
						string part=dstvAttrSet.EvaluateDstvTagItem(ref tokens, ref mainPlateNCTags[i], _dstvTemplate.PutSpaceForEmptyValues);
						writer += _dstvTemplate.Separator + part;
					}
				}
			}
			else {

				writer += "\nW";
                DstvTag[] wTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagW_Plate);
				int i;
				string part;

				for (i = 0; i < wTags.Length; i++) {
					part=dstvAttrSet.EvaluateDstvTagItem(ref tokens, ref wTags[i], _dstvTemplate.PutSpaceForEmptyValues);
					writer += _dstvTemplate.Separator + part;
				}

				DstvTag[] nTags;
				int j;
				string part2;

				if (!string.IsNullOrEmpty(m_myItem.NCFile)) {
					nTags=_dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagN_Beam);
					writer += "\nN";
					for (j = 0; j < nTags.Length; j++) {
						part2=dstvAttrSet.EvaluateDstvTagItem(ref tokens, ref nTags[j], _dstvTemplate.PutSpaceForEmptyValues);
						writer += _dstvTemplate.Separator + part2;
					}
				}

					// Unlike the N line, the A line is always written for a non-main plate; with
					// no A tags it is a bare "\nA".
					writer += "\nA";
                    DstvTag[] aTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTagA_Plate);
					for (i = 0; i < aTags.Length; i++) {
						string part3=dstvAttrSet.EvaluateDstvTagItem(ref tokens, ref aTags[i], _dstvTemplate.PutSpaceForEmptyValues);
						writer += _dstvTemplate.Separator + part3;
					}
			}

			// Runs for main and non-main plates alike, after all lines, to record the DSTV tokens
			// evaluated for this item.
			BomUpdReqUsedObjDataTracker.addTokensFromItem(m_myItem, dstvAttrSet.EvaluatedDstvTokens);
		}

		/// <summary>
		/// Base attributes go in first and FillEmptyTokens last, so it sees every plate attribute;
		/// IContour repeats IContourLength under a second name.
		/// </summary>
		public override void fillAttributes(ref BomLogicAttributeSet attrSet, ref BomUnits bomUnits) {

			base.fillAttributes(ref attrSet, ref bomUnits);

			BomPlateItem item = (BomPlateItem)m_myItem;
			attrSet.AddAttr("IThickness", bomUnits.astUnitOfDistance.getDisplayString(item.Thickness, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IWidth", bomUnits.astUnitOfDistance.getDisplayString(item.Width, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IArea1", bomUnits.astUnitOfArea.getDisplayString(item.Area1, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IArea2", bomUnits.astUnitOfArea.getDisplayString(item.Area2, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IContourLength", bomUnits.astUnitOfDistance.getDisplayString(item.ContourLength, bomUnits.TrimLastZeros));
			attrSet.AddAttr("IContour", bomUnits.astUnitOfDistance.getDisplayString(item.ContourLength, bomUnits.TrimLastZeros));

			BomDbAccess.FillEmptyTokens(ref attrSet, false);
		}
	}
}
