/*
 * Holds one detail drawing of a bill of materials: its file, type and revision data, plus the
 * details placed on it. The XML constructor reads the drawing's attributes and each DetailObject
 * child into the DetailObjects array. While reading, it counts main-part, single-part and overview
 * entries and copies the file name into every detail and into DrawingName. WriteXml emits the
 * drawing as a Drawing element, with one Item per detail whose parent drawing name matches this
 * file. The copy constructor duplicates the scalar fields but shares the detail array with its
 * source.
 */
namespace TorviTo
{
  using System;
  using System.Data;
  using System.Data.OleDb;
  using System.Data.SqlClient;
  using System.Xml;
  using Microsoft.Win32;
  using DSCROOTSCOMLib;
	using System.Windows.Forms;

  public class BomDetailDrawing : BomItem
  {
    //data of detail
    public string  DrawingNumber = "";
    /// <summary>
    /// Bare file name. The XML constructor copies it into each detail's ParentDrawingName and
    /// DrawingName, and WriteXml compares against it to choose which details to write.
    /// </summary>
    public string FileName;
    public string FileLocation;
		/// <summary>
		/// Numeric drawing type kept as text; the XML constructor parses it with int.Parse into an
		/// eDrawingType.
		/// </summary>
		public string DrawingType;
    public string DrawingTypeName;
    public string PrototypeName;
    public string RevisionMark;
    public string RevisionDate;
    public string RevisionDescription;
    public string RevisionAuthor;
    public string IssueDate;
    /// <summary>
    /// Filled from the DrawingDate attribute, not from an attribute named FileDate.
    /// </summary>
    public string FileDate;
    /// <summary>
    /// Taken from the Status of the first detail when the drawing has any details; otherwise left
    /// null.
    /// </summary>
    public string UpdateStatus;
    /// <summary>
    /// Details on this drawing, sized exactly to the number of DetailObject nodes read. It is empty
    /// for a drawing built with the default constructor.
    /// </summary>
    public BomDetailObject[] DetailObjects;
    /// <summary>
    /// Only ever set to 0 or copied in the code shown here.
    /// </summary>
    public int CurrentDetailIndex = 0;
    /// <summary>
    /// These counters start at zero. They grow by one for the drawing's own type and by one per
    /// detail of that type, so a main-part drawing with two main-part details gives nrMainParts =
    /// 3.
    /// </summary>
    public int nrMainParts;
    public int nrSingleParts;
    public int nrOverviews;

    //ctor
    public BomDetailDrawing() 
      : base()
    {
      // Marks the item as a detail drawing for code that dispatches on m_nType.
      m_nType = eSteelObjects.kDetailDrawing;
      DetailObjects = new BomDetailObject[0];
      DrawingNumber="";
      CurrentDetailIndex = 0;
    }
    //ctor
    public BomDetailDrawing(BomDetailDrawing src)
      : base(src)
    {
      DrawingNumber		  = src.DrawingNumber;		  
      FileName            = src.FileName;
      FileLocation        = src.FileLocation;
      DrawingType		      = src.DrawingType;		      
      DrawingTypeName     = src.DrawingTypeName;
      PrototypeName       = src.PrototypeName;
      RevisionMark        = src.RevisionMark;
      RevisionDate        = src.RevisionDate;
      RevisionDescription = src.RevisionDescription;
      RevisionAuthor      = src.RevisionAuthor;
      IssueDate           = src.IssueDate;
      FileDate            = src.FileDate;
      UpdateStatus        = src.UpdateStatus;
      // Only the array reference is copied, so both objects see the same BomDetailObject instances
      // and a change to an element shows in both.
      DetailObjects       = src.DetailObjects;
      CurrentDetailIndex  = src.CurrentDetailIndex;
      nrMainParts         = src.nrMainParts;
      nrSingleParts       = src.nrSingleParts;
      nrOverviews         = src.nrOverviews;
    }

    /*ctor Read drawings from xml*/
    public BomDetailDrawing(XmlNode XmlSrc) 
      : base()
    {
      m_nType = eSteelObjects.kDetailDrawing;
      DetailObjects = new BomDetailObject[0];
      DrawingNumber="";
      CurrentDetailIndex = 0;
      XmlNode tmpNode;
      XmlAttribute XmlAttr;

      /*get Id of drawings*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "id");
      if (XmlAttr!=null)
      {
        Id = XmlAttr.InnerText;
        // The id also seeds UpdReqUsedIds, which WriteXml writes after the Drawing element.
        UpdReqUsedIds = XmlAttr.InnerText;
      }
      /*get fileName of drawings*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "fileName");
      if (XmlAttr!=null)
      {
        FileName = XmlAttr.InnerText;
      }
      /*get fileLocation of drawings*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "fileLocation");
      if (XmlAttr!=null)
      {
        FileLocation = XmlAttr.InnerText;
      }
      /*get Type of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "drawingType");
      if (XmlAttr!=null)
      {
        DrawingType = XmlAttr.InnerText;
      }
      // int.Parse throws when drawingType is absent (DrawingType is still null) or not an integer,
      // so this attribute is effectively required.
      eDrawingType dType = (eDrawingType)int.Parse(DrawingType);
      // Types other than the three handled leave DrawingTypeName null and change no counter. Index
      // 19 of SteelObjectNames names main parts, 18 single parts and 20 overviews.
      switch (dType)
      {
				case eDrawingType.kMainPart:
					DrawingTypeName = BomDbAccess.SteelObjectNames[19];
					++nrMainParts;
					break;
				case eDrawingType.kSinglepart:
					DrawingTypeName = BomDbAccess.SteelObjectNames[18];
					++nrSingleParts;
					break;
				case eDrawingType.kOverview:
					DrawingTypeName = BomDbAccess.SteelObjectNames[20];
					++nrOverviews;
					break;
      }

      /*get drawing number*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "drawingNumber");
      if (XmlAttr!=null)
      {
        DrawingNumber = XmlAttr.InnerText;
      }
      /*get prototype name of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "prototypeName");
      if (XmlAttr!=null)
      {
        PrototypeName = XmlAttr.InnerText;
      }
      /*get revision mark of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "RevisionMark");
      if (XmlAttr!=null)
      {
        RevisionMark = XmlAttr.InnerText;
      }
      /*get revision date of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "RevisionDate");
      if (XmlAttr!=null)
      {
        RevisionDate = XmlAttr.InnerText;
      }
      /*get revision description of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "RevisionDescription");
      if (XmlAttr!=null)
      {
        RevisionDescription = XmlAttr.InnerText;
      }
      /*get revision author of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "RevisionAuthor");
      if (XmlAttr!=null)
      {
        RevisionAuthor = XmlAttr.InnerText;
      }
      /*get issue date of drawing*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "IssueDate");
      if (XmlAttr!=null)
      {
        IssueDate = XmlAttr.InnerText;
      }
      /*get drawing date*/
      XmlAttr = BomUtils.FindAttributeByName(XmlSrc.Attributes, "DrawingDate");
      if (XmlAttr!=null)
      {
        FileDate = XmlAttr.InnerText;
      }

      //the following code read the data from details that are connected to this drawing
      XmlNodeList XmlNodes = XmlSrc.SelectNodes("DetailObject");
      // DetailObjects was just reset to an empty array, so nOldSize is 0 and details fill indices
      // 0 to Count-1; three DetailObject nodes give an array of length 3.
      int nOldSize = DetailObjects.Length;
      System.Array.Resize(ref DetailObjects, nOldSize+XmlNodes.Count);
      for (int i=0;i<XmlNodes.Count;++i)
      {
        // Each slot is created before its attributes are read, so a detail with no attributes
        // still exists with default values.
        DetailObjects[nOldSize+i] = new BomDetailObject();
        /*get Id of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "id");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].Id = XmlAttr.InnerText;
          DetailObjects[nOldSize+i].UpdReqUsedIds = XmlAttr.InnerText;
        }
        /*get title of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "Title");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].Title = XmlAttr.InnerText;
        }
        /*get status of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "Status");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].Status = XmlAttr.InnerText;
        }
        /*get change date of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "ChangedOn");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].ChangedOn = XmlAttr.InnerText;
        }
        /*get name of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "DetailName");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].DetailName = XmlAttr.InnerText;
        }
        /*get type of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "drawingType");
        if (XmlAttr!=null)
        {
          // Unlike the drawing's own type, a missing drawingType is simply skipped here, but a
          // non-numeric value still makes int.Parse throw.
          DetailObjects[nOldSize+i].DrawingType = (eDrawingType)int.Parse(XmlAttr.InnerText);
          switch (DetailObjects[nOldSize+i].DrawingType)
          {
						case eDrawingType.kMainPart:
							{
								DetailObjects[nOldSize+i].DrawingTypeName = BomDbAccess.SteelObjectNames[19];
								++nrMainParts;
								break;
							}
						case eDrawingType.kSinglepart:
							{
								DetailObjects[nOldSize+i].DrawingTypeName = BomDbAccess.SteelObjectNames[18];
								++nrSingleParts;
								break;
							}
						case eDrawingType.kOverview:
							{
								DetailObjects[nOldSize+i].DrawingTypeName = BomDbAccess.SteelObjectNames[20];
								++nrOverviews;
								break;
							}
          }
        }
        /*get style of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "DrawingStyle");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].DrawingStyle = XmlAttr.InnerText;
        }

        /*get process of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "ProcessDescription");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].ProcessName = XmlAttr.InnerText;
        }
        /*get scale of detail*/
        XmlAttr = BomUtils.FindAttributeByName(XmlNodes[i].Attributes, "Scale");
        if (XmlAttr!=null)
        {
          DetailObjects[nOldSize+i].DetailScale = XmlAttr.InnerText;

        }
        /*drawing where the detail was found*/
        DetailObjects[nOldSize+i].ParentDrawingName = FileName; //get the dwg name from xml, not from ctor
        DetailObjects[nOldSize+i].DrawingName = FileName; //get the dwg name from xml, not from ctor

        //get the part number if the drawing for this detail is a main part drawing
        XmlNodeList XmlMainParts = XmlNodes[i].SelectNodes("MainParts");
				if (XmlMainParts.Count > 0)
        {
					// The part number is read only when the detail's type is main part. The first
					// MainParts element must then contain an Item child, whose text becomes
					// ObjectMPNum.
					if(DetailObjects[nOldSize+i].DrawingType == eDrawingType.kMainPart)
          {
						tmpNode = XmlMainParts[0].SelectSingleNode("Item");
						DetailObjects[nOldSize+i].ObjectMPNum = tmpNode.InnerText;
          }
        }
        //get the part number if the drawing for this detail is a single part drawing
        XmlNodeList XmlSingleParts = XmlNodes[i].SelectNodes("SingleParts");
				if (XmlSingleParts.Count > 0)
        {
					// Same rule for single parts: the first SingleParts element must hold an Item,
					// whose text becomes ObjectSPNum.
					if(DetailObjects[nOldSize+i].DrawingType == eDrawingType.kSinglepart)
					{
						tmpNode = XmlSingleParts[0].SelectSingleNode("Item");
						DetailObjects[nOldSize+i].ObjectSPNum = tmpNode.InnerText;
          }
        }
                
      }// end for i
			// The drawing's update status mirrors its first detail only; statuses of later details
			// are not consulted.
			if(XmlNodes.Count > 0)
				UpdateStatus = DetailObjects[0].Status;

      DrawingName = FileName; //needed because of sorting
    }

    /*write details that are on the drawing as attribute to xml*/
    public void WriteXml(ref XmlTextWriter writer, ref LogicSummaryInfo ParentInfo)
    {
      LogicSummaryInfo groupInfo = new LogicSummaryInfo();

      // Header fields are written as child elements of Drawing in a fixed order, before any detail
      // items.
      writer.WriteStartElement("Drawing");

      writer.WriteElementString("DDrawingName", FileName);
      writer.WriteElementString("DDrawingPath", FileLocation);
      writer.WriteElementString("DDrawingType", DrawingTypeName);
      writer.WriteElementString("DRevisionMark", RevisionMark);
      writer.WriteElementString("DDrawingNumber", DrawingNumber);
      writer.WriteElementString("DPrototypeName", PrototypeName);
      writer.WriteElementString("DDrawingDate", FileDate);
      writer.WriteElementString("DRevisionDate", RevisionDate);
      writer.WriteElementString("DRevisionAuthor", RevisionAuthor);
      writer.WriteElementString("DRevisionDescription", RevisionDescription);
      writer.WriteElementString("DDrawingUpdateStatus", UpdateStatus);
			
			// write a dummy item to enable it foreach loop
			writer.WriteStartElement("item");
			writer.WriteElementString("id", "0");
			writer.WriteElementString("class", "0");
			writer.WriteEndElement();
			
      // Only details whose ParentDrawingName equals this FileName are written. Details with a
      // different parent, such as ones added to a shared array from another drawing, are skipped.
      for (int i=0;i<DetailObjects.Length;++i)
      {
        if (DetailObjects[i].ParentDrawingName == FileName)
        {
          writer.WriteStartElement("Item");

          writer.WriteElementString("DDetailTitle", DetailObjects[i].Title);
          writer.WriteElementString("DDetailStatus", DetailObjects[i].Status);
          writer.WriteElementString("DDetailChangedOn", DetailObjects[i].ChangedOn);
          writer.WriteElementString("DDetailName", DetailObjects[i].DetailName);
          // The type label is looked up again in SteelObjectNames rather than taken from
          // DrawingTypeName; any other type writes no DDetailType element.
          switch (DetailObjects[i].DrawingType)
          {
  					case eDrawingType.kMainPart:
              writer.WriteElementString("DDetailType", BomDbAccess.SteelObjectNames[19]);
              break;
					  case eDrawingType.kSinglepart:
              writer.WriteElementString("DDetailType", BomDbAccess.SteelObjectNames[18]);
              break;
					  case eDrawingType.kOverview:
              writer.WriteElementString("DDetailType", BomDbAccess.SteelObjectNames[20]);
              break;
          }
          writer.WriteElementString("DDetailStyle", DetailObjects[i].DrawingStyle);
          writer.WriteElementString("DProcessName", DetailObjects[i].ProcessName);
          writer.WriteElementString("DDwgList", DetailObjects[i].ParentDrawingName);//only the drawing name; no path
          writer.WriteElementString("UpdReqUsedIds", DetailObjects[i].UpdReqUsedIds);
          
          writer.WriteEndElement();
        }
      }

      // UpdReqUsedIds is written after Drawing closes, so it becomes a sibling of Drawing inside
      // the enclosing element.
      writer.WriteEndElement();
      writer.WriteElementString("UpdReqUsedIds", UpdReqUsedIds);
      ParentInfo.AddValuesFrom(groupInfo);
    }
  }
}
