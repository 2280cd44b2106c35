/*
 * Collects BOM totals (weight, exact weight, paint, amount, main amount) next to a wrapped header
 * record and renders them as report output. Call setValues before any output method, or the totals
 * stay at the constructor's zeros. writeXml emits one header element. fillAttributes turns the
 * same data into a named attribute set. writeDstv builds on fillAttributes and evaluates the
 * template's header tags into numbered text lines. The bolt count lives in the header record, not
 * in this object.
 */
using DSCROOTSCOMLib;

using System;
using System.Xml;

namespace TorviTo
{
	public class BomLogicHeader
	{
		/// <summary>
		/// Header record that supplies the project text fields; setValues also writes the bolt
		/// count into it.
		/// </summary>
		private BomHeader m_myHeader;
		/// <summary>
		/// Totals are held as double; setValues receives amount and mainAmount as long and widens
		/// them.
		/// </summary>
		public double m_amount;
		public double m_weight;
		public double m_exactWeight;
		public double m_paint;
		public double m_mainAmount;

		public BomLogicHeader(
			BomHeader							header)
		{
			m_myHeader = header ;
			m_amount = 0.0 ;
			m_weight = 0.0 ;
			m_exactWeight = 0.0 ;
			m_paint = 0.0 ;
			m_mainAmount = 0.0 ;
		}

		public void setValues(
			double								weight,
			double								exactWeight,
			long								amount,
			double								paint,
			long								mainAmount,
			long								amountBolts)
		{
			m_amount = amount;
			m_exactWeight = exactWeight;
			m_weight = weight;
			m_paint = paint;
			m_mainAmount = mainAmount;
			// The bolt count is not kept in a field here; writeXml reads it back from the header
			// as AmountBolts.
			m_myHeader.AmountBolts = amountBolts;
		}

		// XML
		public virtual void writeXml(
			ref XmlTextWriter					writer,
			ref BomUnits						bomUnits,
			ref LogicSummaryInfo				ParentInfo)
		{
			writer.WriteStartElement("header");

			writer.WriteElementString("MainAmount", m_mainAmount.ToString());
			writer.WriteElementString("File", m_myHeader.ModelFilename);
			writer.WriteElementString("TemplateName", m_myHeader.Template);
			writer.WriteElementString("TemplateType", m_myHeader.TemplateType.ToString());
			writer.WriteElementString("Update", m_myHeader.Update);		
			writer.WriteElementString("AmountBolts", m_myHeader.AmountBolts.ToString());
			// When BomUtils.AutomaticTests is set, Extract and later Date are left out, so the
			// element set differs from a normal run; Time is still always written.
			if (!BomUtils.AutomaticTests) // TEC-12845
			{
				writer.WriteElementString("Extract", m_myHeader.Extract);
			}
            writer.WriteElementString("ExtractID", m_myHeader.ExtractId);			
			writer.WriteElementString("Name", m_myHeader.Name);
			writer.WriteElementString("Number", m_myHeader.Number);
			writer.WriteElementString("Client", m_myHeader.Client);
			writer.WriteElementString("Building", m_myHeader.Building);
			writer.WriteElementString("BuildingLocation", m_myHeader.BuildingLocation);
			writer.WriteElementString("Contractor", m_myHeader.Contractor);
			writer.WriteElementString("UserProjAttr1", m_myHeader.UserProjAttr1);
			writer.WriteElementString("UserProjAttr2", m_myHeader.UserProjAttr2);
			writer.WriteElementString("UserProjAttr3", m_myHeader.UserProjAttr3);
			writer.WriteElementString("UserProjAttr4", m_myHeader.UserProjAttr4);
			writer.WriteElementString("UserProjAttr5", m_myHeader.UserProjAttr5);
			writer.WriteElementString("OrderDate", m_myHeader.DateOrder);
			writer.WriteElementString("Designer", m_myHeader.Designer);
			writer.WriteElementString("ConstructionDate", m_myHeader.DateConstruction);
			writer.WriteElementString("Detailer", m_myHeader.Detailer);
			if (!BomUtils.AutomaticTests) // TEC-12845
			{
				// Invariant culture keeps this date format independent of the machine's regional
				// settings.
				writer.WriteElementString("Date", DateTime.Today.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo));
			}
			writer.WriteElementString("Time", DateTime.Now.ToShortTimeString());
			// The two-digit year comes from subtracting 2000, and d02 pads each part; 5 March 2024
			// gives 05, 03 and 24, so ShortDate is "050324".
			int _iYY = DateTime.Today.Year - 2000;
			writer.WriteElementString("ShortDate", string.Format("{0:d02}{1:d02}{2:d02}",
				DateTime.Today.Day,
				DateTime.Today.Month,
				_iYY));
			// The XML always carries this literal placeholder, whereas fillAttributes uses
			// BomDbAccess.C0_DSTVDrawingNo.
			writer.WriteElementString("DrawingNo", "??");
			writer.WriteElementString("Price", m_myHeader.Price.ToString());
			writer.WriteElementString("NumberOfDrawings", m_myHeader.NumberOfDrawings.ToString());
			writer.WriteElementString("NumberOfDetails" , m_myHeader.NumberOfDetails.ToString());
			writer.WriteElementString("NumberOfMPs" , m_myHeader.NumberOfMPs.ToString());
			writer.WriteElementString("NumberOfSPs" , m_myHeader.NumberOfSPs.ToString());
			writer.WriteElementString("NumberOfOverviews", m_myHeader.NumberOfOverviews.ToString());
     
			// Weight and paint go through the unit objects' display formatting with the
			// TrimLastZeros setting; Amount is written as the plain double ToString.
			writer.WriteElementString("Weight", bomUnits.astUnitOfWeight.getDisplayString(m_weight, bomUnits.TrimLastZeros));
			writer.WriteElementString("ExactWeight", bomUnits.astUnitOfWeight.getDisplayString(m_exactWeight, bomUnits.TrimLastZeros));

			writer.WriteElementString("Paint", bomUnits.astUnitOfArea.getDisplayString(m_paint, bomUnits.TrimLastZeros));

			writer.WriteElementString("Amount", m_amount.ToString());

			writer.WriteEndElement();
		}
		public virtual void fillAttributes(
			ref BomLogicAttributeSet			attrSet,
			ref BomUnits						bomUnits)
		{
			attrSet.AddAttr("File", m_myHeader.ModelFilename);
			// Extract is added here whether or not AutomaticTests is set.
			attrSet.AddAttr("Extract", m_myHeader.Extract);
			// Update takes UpdateIndexId here, not the Update string that writeXml uses.
			attrSet.AddAttr("Update", m_myHeader.UpdateIndexId);
			attrSet.AddAttr("Name", m_myHeader.Name);
			attrSet.AddAttr("Number", m_myHeader.Number);
			attrSet.AddAttr("Client", m_myHeader.Client);
			attrSet.AddAttr("Building", m_myHeader.Building);
			attrSet.AddAttr("LocationBuilding", m_myHeader.BuildingLocation);
			attrSet.AddAttr("Contractor", m_myHeader.Contractor);
			attrSet.AddAttr("OrderDate", m_myHeader.DateOrder);
			attrSet.AddAttr("Designer", m_myHeader.Designer);
			attrSet.AddAttr("ConstructionDate", m_myHeader.DateConstruction);
			attrSet.AddAttr("Detailer", m_myHeader.Detailer);
			// The month abbreviation follows the current culture, e.g. "05-Mar-2024" in English,
			// unlike the invariant format in writeXml.
			attrSet.AddAttr("Date", DateTime.Today.ToString("dd-MMM-yyyy"));
			attrSet.AddAttr("Time", DateTime.Now.ToShortTimeString());
			int _iYY = DateTime.Today.Year - 2000;
			attrSet.AddAttr("ShortDate", String.Format("{0:d02}{1:d02}{2:d02}",
				DateTime.Today.Day,
				DateTime.Today.Month,
				_iYY));
			attrSet.AddAttr("DrawingNo", BomDbAccess.C0_DSTVDrawingNo);

			attrSet.AddAttr("Weight", bomUnits.astUnitOfWeight.getDisplayString(m_weight, bomUnits.TrimLastZeros));
			attrSet.AddAttr("Paint", bomUnits.astUnitOfArea.getDisplayString(m_paint, bomUnits.TrimLastZeros));
			attrSet.AddAttr("Amount", m_amount.ToString());
			attrSet.AddAttr("MainAmount", m_mainAmount.ToString());

			attrSet.AddAttr("UserProjAttr1", m_myHeader.UserProjAttr1);
			attrSet.AddAttr("UserProjAttr2", m_myHeader.UserProjAttr2);
			attrSet.AddAttr("UserProjAttr3", m_myHeader.UserProjAttr3);
			attrSet.AddAttr("UserProjAttr4", m_myHeader.UserProjAttr4);
			attrSet.AddAttr("UserProjAttr5", m_myHeader.UserProjAttr5);

			// Befuellt die Tokens, die nicht uebergeben wurden, aber wie %NAM oder %FPR0 bei der Suche nach Tokens
			// abgefragt werden
			BomDbAccess.FillEmptyTokens(ref attrSet, true);			
		}

		/// <summary>
		/// Appends the header block to writer. Tags are read from the template's header tag array
		/// strictly in order through iTag. Each line is prefixed with its DSTV line number and the
		/// template separator.
		/// </summary>
		public virtual void writeDstv(
			ref string						writer,
			ref BomUnits					bomUnits,
			ref BomDstvTemplate				_dstvTemplate)
		{
			BomLogicAttributeSet attrSetHeader = new BomLogicAttributeSet() ;
			fillAttributes(ref attrSetHeader, ref bomUnits);

			// Evaluates Usertokens for Header
			DSCROOTSCOMLib.GenericString _strExpressions ;
			// The token expressions produced here are passed to every EvaluateDstvTagItem call
			// below.
			attrSetHeader.FillTokens(out _strExpressions) ;

			DstvTag [] dstvHeaderTags = _dstvTemplate.getDstvTagAt(eDstvTemplatePart.kDstvTag_Header);
			int iTag = 0;

			// Tag0
			string item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
			// iTag is 0 here, so the prefix is "0", matching the literal prefixes of the later
			// lines.
			writer	+=	iTag + _dstvTemplate.Separator + item	+	"\n";
			iTag++;
	
			// Tag1
			item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
			writer	+=	"1" + _dstvTemplate.Separator + item + "\n";
			iTag++;

			// Tag2
			item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
			// iTag is not advanced after Tag2; the loops below increment it before each read, so
			// Tag3 starts at index 3.
			writer	+=	"2" + _dstvTemplate.Separator + item + "\n";

			// Tag3
			writer += "3";
			int i;
			for (i = 0; i < 5; i++)
			{
				iTag++;
				item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
				writer	+=	_dstvTemplate.Separator + item;
			}
			writer += "\n";

			// Tag4
			writer += "4";
			for (i = 0; i < 2; i++)
			{
				iTag++;
				item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
				writer	+=	_dstvTemplate.Separator + item;
			}
			writer += "\n";

			// Tag5
			iTag++;
			item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
			writer	+=	"5" + _dstvTemplate.Separator + item + "\n";

			// Tag9 - EndOfLine
			writer += "9";
			// The final line gets no trailing newline.
			for (i = 0; i < 11; i++)
			{
				iTag++;
				item = attrSetHeader.EvaluateDstvTagItem(ref _strExpressions, ref dstvHeaderTags[iTag], _dstvTemplate.PutSpaceForEmptyValues);
				writer	+=	_dstvTemplate.Separator + item;
			}

			// utilized header tokens for 'OemUpdateRequired' check:
			BomUpdReqUsedObjDataTracker.m_UsedHeaderTokens = attrSetHeader.EvaluatedDstvTokens ;
		} // writeDstv

	} // class BomLogicHeader
} // namespace TorviTo
