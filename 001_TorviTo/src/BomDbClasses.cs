/*
 * Plain data holders for BOM database results: a run-name and value pair, an integer id with a
 * name, and a model extract record. Each constructor only copies its arguments into public fields.
 */
namespace TorviTo
{
    public class BomDbRunnameValuePair
    {
        public string strRunname;
        public string strValue;

        public BomDbRunnameValuePair(string runname, string val)
        {
            strRunname = runname;
            strValue = val;
        }
    }
    public class BomDbKeyNamePair
    {
        public int id;
        public string Name;
        public BomDbKeyNamePair(int idC, string NameC)
        {
            id = idC;
            Name = NameC;
        }
    }
    public class BomDbModelExtractData
    {
        public int id;
        public string Name;
        public string SelectionApplication;
        /// <summary>
        /// The date is kept exactly as passed, as text; nothing here parses or checks it.
        /// </summary>
        public string date;
        public BomDbModelExtractData(int idC, string NameC, string SelectionApp, string sDate)
        {
            id = idC;
            Name = NameC;
            SelectionApplication = SelectionApp;
            date = sDate;
        }
    }
}
