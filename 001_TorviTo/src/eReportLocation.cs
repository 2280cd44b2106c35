/*
 * Reads and writes report data through ODBC connections whose strings come from
 * DataSources.getDBConnectionString, and keeps several lookup tables in static caches for the life
 * of the process. The caches hold configuration defaults, DStV tables, field tokens, prompts and
 * model selection applications; each is filled on its first access and reused afterwards. Init
 * must run before the template and report-type methods, because it registers the project and
 * creates the advance and user access objects that those methods cast and call. Template, type and
 * category operations take an eReportLocation and use either the matching access object or an ODBC
 * connection built by getConnectionStringFromReportLocation.
 */
using System;
using System.Data;
using System.Xml;
using System.Data.Odbc;
using System.Windows.Forms;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using DotNetRoots;
using DSCROOTSCOMLib;
using TorviTo.Properties;

namespace TorviTo
{
    public static partial class BomDbAccess
    {
        /// <summary>
        /// Created once by Init and shared by every location-dependent method; the casts on these
        /// fields throw NullReferenceException if Init has not run.
        /// </summary>
        private static AdvanceProjectAccess m_advanceProject = null;
        private static UserProjectAccess m_userProject = null;
        /// <summary>
        /// Null when Init was given a path to a file that does not exist; IsProjectDbAvailable and
        /// several project branches test this before using it.
        /// </summary>
        private static Project m_project = null;

      /// <summary>
      /// Filled by Init with 26 slots, where the name of TemplateReportObjects key n is stored at
      /// index n - 1.
      /// </summary>
      public static string[] SteelObjectNames = null;

      /// <summary>
      /// Prompt texts keyed by error number in the range 27000 to 27199, loaded once by ReadPrompts
      /// and read through getPrompt.
      /// </summary>
      private static Dictionary<int, string> PromptsDic = new Dictionary<int, string>();
        /// <summary>
        /// Maps a ModelSelectionApplications key to its RunName, so getModelExtractList can show an
        /// application name in place of its key.
        /// </summary>
        private static Dictionary<int, string> ModelSelectionAppDic = new Dictionary<int, string>();

        /// <summary>
        /// Token caches, one per eTokenType, filled by LoadTokensFromValvonixProject; once set they
        /// are handed out as they are and not reloaded.
        /// </summary>
        public static DataRowCollection m_TokensCollection = null;
        public static DataRowCollection m_HeaderTokensCollection = null;
        public static DataRowCollection m_PictureTokensCollection = null;

        public static bool IsProjectDbAvailable { get { return (null != m_project); } }

        /// <summary>
        /// Path last registered by Init, compared so that the same project file is not registered
        /// again.
        /// </summary>
        private static string m_strProjectDatabaseName = "";
        /// <summary>
        /// For these string caches, null or empty means "not read yet", so a configuration value
        /// that is empty is queried again on every access.
        /// </summary>
        private static string m_strDefaultSumPlate = null;
        private static string m_DSCMode = null;
        private static string m_strC40_MainpartMarkSeparator = null;
        private static string m_strC300_TypeExtern = null;
        private static string m_strC0_DSTVDrawingNo = null;
        /// <summary>
        /// -99999 marks "not read yet"; ReadDefaultINT gives 0 for a missing key, so after the
        /// first read the value is cached even when it is 0.
        /// </summary>
        private static int m_nC0_BOMSuppressLastZeros = -99999;
        private static DataRowCollection m_DstvObjects = null;
        private static DataRowCollection m_DstvPart = null;
        /// <summary>
        /// Seven tag arrays, one per DStV part, built by readTemplateDStVTagTable.
        /// </summary>
        private static DstvTag[][] m_arrDstvTags = null;

        /// <summary>
        /// Built on first use and then cached, because the result is never empty. The prefix is the
        /// part of C300_TypeExtern before its first '%'. For example, "PL%Thick" gives the prefix
        /// "PL" and the result "PL%IThick". A value with no '%', an empty value or a null value
        /// gives "%IThick".
        /// </summary>
        public static string DefaultSumPlate
        {
          get {
            if( string.IsNullOrEmpty( m_strDefaultSumPlate ) )
            {
              m_strDefaultSumPlate = "%IThick";
              string strExtern = C300_TypeExtern;
              if( null != strExtern && strExtern.IndexOf( '%' ) > -1 ) {
                strExtern = strExtern.Substring( 0, strExtern.IndexOf( '%' ) );
                m_strDefaultSumPlate = strExtern + "%IThick";
              }

            }
            return m_strDefaultSumPlate; }
        }
        /// <summary>
        /// The owner key is read only once, because ReadDefaultStr returns "" and not null when the
        /// key is missing. The comparison ignores case, so "dsc" and "DSC" both give true, and an
        /// empty value gives false.
        /// </summary>
        public static bool DSCMode
        {
            get {
                if( null == m_DSCMode )
                    m_DSCMode = ReadDefaultStr( "ODBC_OwnerKey" );
               return ( 0 == (string.Compare( m_DSCMode, "DSC", StringComparison.InvariantCultureIgnoreCase ) ) );
            }
        }
        /// <summary>
        /// Read lazily from Default_STR; an empty result leaves the cache empty, so the next access
        /// queries again.
        /// </summary>
        public static string C40_MainpartMarkSeparator
        {
            get {
                if( string.IsNullOrEmpty(m_strC40_MainpartMarkSeparator) ) 
                    m_strC40_MainpartMarkSeparator = ReadDefaultStr( "C40_MainpartMarkSeparator" );
                return m_strC40_MainpartMarkSeparator; }
        }
        public static string C300_TypeExtern
        {
            get {
                if( string.IsNullOrEmpty(m_strC300_TypeExtern) ) 
                    m_strC300_TypeExtern = ReadDefaultStr( "C300_TypeExtern" );
                return m_strC300_TypeExtern; }
        }
        public static string C0_DSTVDrawingNo
        {
            get {
                if( string.IsNullOrEmpty(m_strC0_DSTVDrawingNo) ) 
                    m_strC0_DSTVDrawingNo = ReadDefaultStr( "C0_DSTVDrawingNo" );
                return m_strC0_DSTVDrawingNo; }
        }
        /// <summary>
        /// The configured integer is read once through ReadDefaultINT; lookup and read errors make
        /// it 0.
        /// </summary>
        public static int C0_BOMSuppressLastZeros
        {
            get {
                if( -99999 == m_nC0_BOMSuppressLastZeros ) 
                    m_nC0_BOMSuppressLastZeros = ReadDefaultINT( "C0_BOMSuppressLastZeros" );
                return m_nC0_BOMSuppressLastZeros; }
        }
        /// <summary>
        /// The advance database is queried only on the first access. The rows belong to a
        /// disconnected DataTable, so they stay usable after the using block closes the connection.
        /// </summary>
        public static DataRowCollection DstvObjects 
        { 
            get {
                 if( null == m_DstvObjects) {
                    using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kADVANCE ) ) ) {
                        myConnection.Open();
                        string sqlComand = "SELECT [Key],[RunName],[NameObject] FROM TemplateDStVObjects";
                        OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                        DataTable objectsTable = new DataTable();
                        DAdapter.Fill( objectsTable );
                        m_DstvObjects = objectsTable.Rows;
                    }                   
                 }
                return m_DstvObjects; }
        }
        /// <summary>
        /// The query has no ORDER BY, so row positions follow whatever order the driver returns;
        /// getDstvPartName depends on these positions.
        /// </summary>
        public static DataRowCollection DstvPart 
        { 
            get {
                 if( null == m_DstvPart) {
                    using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kADVANCE ) ) ) {
                        myConnection.Open();
                        string sqlComand = "SELECT [Key],[RunName] FROM [TemplateDStVPart]";
                        OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                        DataTable objectsTable = new DataTable();
                        DAdapter.Fill( objectsTable );
                        m_DstvPart = objectsTable.Rows;
                    }                   
                 }
                return m_DstvPart; }
        }
        /// <summary>
        /// Uses the enum value as a row position and not as the Key column. For example, an enum
        /// value of 2 reads the RunName of the third row. An index at or past the row count gives
        /// "", and a DBNull RunName passes the null check and turns into "" through ToString.
        /// </summary>
        public static string getDstvPartName( eDstvPart _part )
        {
           int iPart = (int) _part;
            string strPart = "";
            DataRowCollection rows = DstvPart;
            if(null != rows && rows.Count > iPart && (null != rows[iPart]["RunName"])) 
            {
                strPart = rows[iPart]["RunName"].ToString();
            }
            return strPart;
        }

        /// <summary>
        /// Reads every tag once, ordered by Key, and splits them into seven arrays by the Part
        /// column. Slot i holds the rows whose Part is i + 1, so Part values outside 1 to 7 are not
        /// kept in any slot.
        /// </summary>
        private static void readTemplateDStVTagTable()
        {
            // A second call returns at once, so the table is read only one time per process.
            if( null != m_arrDstvTags ) return;
            m_arrDstvTags = new DstvTag[ 7 ][];
            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kADVANCE ) ) ) {
                myConnection.Open();
                string strSql = "SELECT [Key],[RunName],[Type],[Length],[Decimal],[Value],[Part],[Editable] FROM [TemplateDStVTag] ORDER BY [Key]";
                OdbcDataAdapter DAdapter = new OdbcDataAdapter( strSql, myConnection );
                DataTable tagsTable = new DataTable();
                DAdapter.Fill( tagsTable );
                for(int i=0; i<7; i++)
                {
                    int iPart = 1 + i;
                    // A DataTable filter expression, for example "Part = 3" when i is 2.
                    string strCriteria = "Part = " + iPart.ToString();
                    DataRow[] rows = tagsTable.Select( strCriteria );
                    DstvTag[] _dstvTags = new DstvTag[ rows.Length ];
                    for(int j=0; j < rows.Length; j++) {
                        _dstvTags[j] = new DstvTag( rows[j] );
                    }
                    m_arrDstvTags[i] = _dstvTags;
                }
            }
        }

        /// <summary>
        /// Indexes the cached arrays directly by the enum value, and slot 0 holds Part 1, so an
        /// enum value of 0 returns the tags whose Part is 1. It returns a new array with a new
        /// DstvTag built from each cached tag, so replacing elements in the result does not change
        /// the cache. A value of 7 or more throws IndexOutOfRangeException.
        /// </summary>
        public static DstvTag[] getDstvTagsAt( eDstvPart _part )
        {
            if( null == m_arrDstvTags ) readTemplateDStVTagTable();
            DstvTag[] arrOriginal = m_arrDstvTags[ (int) _part ];
            DstvTag[] copyTags = new DstvTag[ arrOriginal.Length ];
            for(int j=0; j < arrOriginal.Length; j++) {
                copyTags[j] = new DstvTag( arrOriginal[j] );
            }
            return copyTags;
        }

        /// <summary>
        /// Maps the three report locations to their data sources; any other value gives an empty
        /// connection string.
        /// </summary>
        private static string getConnectionStringFromReportLocation( eReportLocation loc )
        {
            switch( loc )
            {
                case eReportLocation.kAdvance:
                    return DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kADVANCE );
                case eReportLocation.kUser:
                    return DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kUSER );
                case eReportLocation.kProject:
                    return DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kPROJECT );
            }
            return "";
        }

      /// <summary>
      /// Writes the embedded ExtractExample.xml resource into the temp folder only when the file is
      /// not there yet, so an existing file is kept as it is. Any error during the write is
      /// swallowed, and the path is returned whether or not the file was written.
      /// </summary>
      public static string saveExtractExample()
      {
        // GetTempPath ends with a directory separator, so plain concatenation gives a full file
        // path.
        string sFullNameName = Path.GetTempPath() + Settings.Default.XmlExtractExample;

        if( ! File.Exists( sFullNameName ) ) {
          try {
            Stream fromStream = Assembly.GetExecutingAssembly().GetManifestResourceStream( "TorviTo.Resources.ExtractExample.xml" );
            using( StreamReader rdr = new StreamReader( fromStream ) ) {
              using( StreamWriter wtr = new StreamWriter( sFullNameName ) ) {
                wtr.Write( rdr.ReadToEnd() );
              }
            }
          }
          catch { }
        }
        return sFullNameName;
      }


        /*******************************************************************
         * Loads the field tokens and headers from ValvonixDatabases
         ******************************************************************/
        public static void LoadTokensFromValvonixProject( eTokenType _type, ref DataRowCollection collection )
        {
            // Each token type has its own cache, and the first call fills it from the template
            // database. The ref argument receives the shared cached collection itself, so the
            // caller's collection and the cache are the same object.
            DataTable tokensTable;
            switch( _type )
            {
                case eTokenType.kTxtDetail:
                    // A cached detail collection is returned at once, so the BomSpecific rows are
                    // merged only on the first load, according to m_BomTemplateType at that
                    // moment.
                    if( m_TokensCollection != null )
                    {
                        collection = m_TokensCollection;
                        return;
                    }
                    tokensTable = new DataTable();
                    using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kTEMPLATE ) ) ) {
                        myConnection.Open();
                        string sqlComand = "SELECT * FROM TemplateField ORDER BY RunName";
                        OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                        DAdapter.Fill( tokensTable );
                        m_TokensCollection = tokensTable.Rows;
                        collection = m_TokensCollection;
                    }
                    // The extra rows are added only when TemplateField returned at least one row
                    // and the template type is kNormal.
                    if( m_TokensCollection.Count > 0 && BomModelExtractRepr.m_BomTemplateType == eTemplateType.kNormal )
                    {
                       using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kTEMPLATE ) ) ) {
                            myConnection.Open();
                            string sqlComand = "SELECT * FROM TemplateField_BomSpecific ORDER BY RunName";
                            OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                            DataTable tmpTable = new DataTable();
                            DAdapter.Fill( tmpTable );
                            for(int j =0; j <tmpTable.Rows.Count; j++)
                            {
                                // NewRow uses the TemplateField schema, so that table must have
                                // Key, RunName and DataField columns. The copied rows fill only
                                // those three columns, and any other column keeps its default.
                                DataRow newRow = tokensTable.NewRow();
                                // A row with DBNull in Key, RunName or DataField is skipped. Added
                                // rows go to the end of the collection, so the merged set is no
                                // longer fully sorted by RunName.
                                if( tmpTable.Rows[j]["Key"] != System.DBNull.Value && tmpTable.Rows[j]["RunName"] != System.DBNull.Value && tmpTable.Rows[j]["DataField"] != System.DBNull.Value )
                                {
                                    newRow["Key"] = tmpTable.Rows[j]["Key"];
                                    newRow["RunName"] = tmpTable.Rows[j]["RunName"];
                                    newRow["DataField"] = tmpTable.Rows[j]["DataField"];
                                    m_TokensCollection.Add( newRow );
                                }
                            }
                            collection = m_TokensCollection;
                        }
                        
                    }
                    break;
                case eTokenType.kTxtHeader:
                    if( m_HeaderTokensCollection != null )
                    {
                        collection = m_HeaderTokensCollection;
                        return;
                    }
                    using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kTEMPLATE ) ) ) {
                        myConnection.Open();
                        string sqlComand = "SELECT * FROM TemplateFieldHeader ORDER BY RunName";
                        OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                        tokensTable = new DataTable();
                        DAdapter.Fill( tokensTable );

                        m_HeaderTokensCollection = tokensTable.Rows;
                        collection = m_HeaderTokensCollection;
                    }
                    break;
                case eTokenType.kPicture:
                    if( m_PictureTokensCollection != null ) {
                        collection = m_PictureTokensCollection;
                        return;
                    }
                    using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kTEMPLATE ) ) ) {
                        myConnection.Open();
                        string sqlComand = "SELECT * FROM TemplateFieldPicture ORDER BY RunName";
                        OdbcDataAdapter DAdapter = new OdbcDataAdapter( sqlComand, myConnection );
                        tokensTable = new DataTable();
                        DAdapter.Fill( tokensTable );

                        m_PictureTokensCollection = tokensTable.Rows;
                        collection = m_PictureTokensCollection;
                    }
                    break;
                // Any other token type leaves the caller's collection unchanged.
                default:
                    break;
            }
        }

        /// <summary>
        /// Adds an attribute with an empty value for each token row whose DStV column is 1 and
        /// whose Kernel is not DBNull. Every '%' is removed from the name, so "%Weight%" becomes
        /// "Weight". The unboxing cast requires DStV to hold an int; any other type throws
        /// InvalidCastException.
        /// </summary>
        public static void FillEmptyTokens( ref BomLogicAttributeSet attrSet, bool bForHeader )
        {
            eTokenType ttype = bForHeader ? eTokenType.kTxtHeader : eTokenType.kTxtDetail;

            // The rows are received in a local collection, so a header request leaves the cached
            // detail tokens as they are.
            DataRowCollection tokens = null;
            LoadTokensFromValvonixProject( ttype, ref tokens );
            foreach(DataRow row in tokens)
            {
                if( (System.DBNull.Value != row["DStV"]) && (System.DBNull.Value != row["Kernel"]) && ( 1 == (int)(row["DStV"])) )
                {
                    string sCName = (string) row["Kernel"];
                    sCName = sCName.Replace( "%", "" );
                    attrSet.AddAttr( sCName, "");
                }
            }
        }


        /***************************************************************************************************
         * Fills an array with all possible rome token names and the corresponding data structure name
         * that is filled into
         ***************************************************************************************************/
        public static BomDbRunnameValuePair[] getMappingsRunNameList()
        {
            // Reads the TemplateMapping table from the user database into pairs of RunName and
            // Kernel, with NULL turned into "". The array grows by one for each row, so an empty
            // table gives an empty array and not null.
            BomDbRunnameValuePair[] arrPairs = new BomDbRunnameValuePair[0];

            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kUSER) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT RunName,Kernel FROM TemplateMapping";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );

                OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                int counter = 0;
                while(odbcReader.Read())
                {
                    string strRows0 = "";
                    string strRows1 = "";
                    if (!odbcReader.IsDBNull(0))
                        strRows0 = odbcReader[0].ToString();
                    if (!odbcReader.IsDBNull(1))
                        strRows1 = odbcReader[1].ToString();

                    Array.Resize<BomDbRunnameValuePair> (ref arrPairs, counter + 1);
                    arrPairs[counter] = new BomDbRunnameValuePair( strRows0, strRows1 );
                    counter++;
                }

                odbcReader.Close();
            }
            return arrPairs;
        }

        /// <summary>
        /// Single quotes are doubled so the name can sit inside a SQL literal; for example,
        /// "O'Neil" becomes "O''Neil". The method returns the Key of the first matching row, or -1
        /// when there is no match or the key is NULL. A null name throws on Replace.
        /// </summary>
        public static int getReportTypeKeyFromProject( string reportTypeName )
        {
            int nKey = -1;
            reportTypeName = reportTypeName.Replace("'", "''");
            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kPROJECT ) ) ) {
                myConnection.Open();
                string sqlCommand = "SELECT [Key] FROM ReportTypes WHERE RunName='" + reportTypeName + "'";
                OdbcCommand odbcCommand = new OdbcCommand(sqlCommand, myConnection );

                OdbcDataReader reader = odbcCommand.ExecuteReader();
                if(reader.Read() )
                {
                    if (!reader.IsDBNull(0))
                        nKey = reader.GetInt32(0);
                }
                reader.Close();
            }
            return nKey;
        }

        /// <summary>
        /// Copies the report type of an advance or user template into the project database and
        /// returns the key of that type in the project. A project location returns -1 at once. The
        /// type comes from the advance access object for kAdvance and from the user access object
        /// for every other location. The method returns -1 when the template is not found or its
        /// Type is NULL.
        /// </summary>
        public static int saveReportTypeToProject( eReportLocation location, long templateKey )
        {
            int nReportTypeKey = -1;
            if( eReportLocation.kProject == location ) return nReportTypeKey;
            using(OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location )) ) {
                myConnection.Open();
                string sqlCommand = "SELECT [Type] FROM ReportTemplates WHERE [Key]=" + templateKey.ToString();
                OdbcCommand odbcCommand = new OdbcCommand(sqlCommand, myConnection );

                OdbcDataReader reader = odbcCommand.ExecuteReader();
                if(reader.Read() )
                {
                    if (!reader.IsDBNull(0))
                    {
                        int nReports = reader.GetInt32(0);
                        ReportType newType = new ReportTypeClass();
                        if( (int) eReportLocation.kAdvance == (int) location )
                            (m_advanceProject as IAdvanceProjectAccess).getReportTypeByKey( ref nReports, newType );
                        else
                            (m_userProject as IUserProjectAccess).getReportTypeByKey(ref nReports, newType);

                        // The name match is exact against the project database. -1 means no match,
                        // and a new project type is saved with Key -1 so the save assigns the key.
                        int nReportTypKey = getReportTypeKeyFromProject( newType.sRunName );

                       if( -1 == nReportTypKey)
                        {
                            int one = 0;
                            newType.Key = -1;
                            newType.Save(m_project, ref one);
                            nReportTypeKey = newType.Key;
                        }
                        else
                            nReportTypeKey = nReportTypKey;

                    }
                }

                reader.Close();
            }
            
            return nReportTypeKey;
        }

        /****************************************************************
         * Create a default zero key in the Model Extract database table
         * This may be necessary for DSC (not for ASC!)
         ****************************************************************/
        public static void insertZeroKeyModelExtract()
        {
            using(OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kPROJECT) ) ) {
                myConnection.Open();
                string sqlComand = "Insert Into [ModelExtracts] ([Key],[Runname]) Values(0,'-')";
                OdbcCommand command = new OdbcCommand(sqlComand, myConnection );
                try
                {
                    command.ExecuteNonQuery();
                }
                catch
                {
                }
            }
        }


        /***********************************************************
         * Make sure that the type to be used for the DEFAULT TEMPLATE 
         * exists in the project database (ReportTypes table) 
         * returns -1 if type was not found in the project AND could not be created
         ***********************************************************/
        public static int saveReportTypeToProject( string typeName )
        {
            int retKey = -1;
            int nTypeKey = getReportTypeKeyFromProject( typeName );
            if( -1 == nTypeKey )
            {
                ReportType aType = new ReportTypeClass();
                int result = 0;
                aType.Key = -1;
                aType.sRunName = typeName;
                aType.Save(m_project, ref result);
                retKey = aType.Key;
            }
            else
                retKey = nTypeKey;
            return retKey;
        }

        /*******************************************************************
         * Fills the category array with data from the corresponding database
         * These values are the category descriptions and not the ids
         ******************************************************************/
        public static BomDbKeyNamePair[] GetReportCategories( eReportLocation location )
        {
            BomDbKeyNamePair[] arrCategories = new BomDbKeyNamePair[0];
            using( OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key],RunName FROM ReportCategories ORDER BY RunName";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );

                OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                int counter = 0;
                while(odbcReader.Read())
                {
                    int id = -1;
                    string strRows1 = "";
                    if (!odbcReader.IsDBNull(0))
                        id = odbcReader.GetInt32(0);
                    if (!odbcReader.IsDBNull(1))
                        strRows1 = odbcReader[1].ToString();

                    Array.Resize<BomDbKeyNamePair> (ref arrCategories, counter + 1);
                    arrCategories[counter] = new BomDbKeyNamePair( id, strRows1 );
                    counter++;
                }

                odbcReader.Close();
            }
            return arrCategories;
        }

        /*******************************************************************
         * Fills the type array from a database for all report types of a given category
         ******************************************************************/
        public static BomDbKeyNamePair[] GetReportTypesByCategory( eReportLocation location, int key )
        {
            BomDbKeyNamePair[] arrTypes = new BomDbKeyNamePair[0];
            using( OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key],RunName FROM ReportTypes WHERE Category=" + key.ToString() + " ORDER BY RunName";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );

                OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                int counter = 0;
                while(odbcReader.Read())
                {
                    int id = -1;
                    string strRows1 = "";
                    if (!odbcReader.IsDBNull(0))
                        id = odbcReader.GetInt32(0);
                    if (!odbcReader.IsDBNull(1))
                        strRows1 = odbcReader[1].ToString();

                    Array.Resize<BomDbKeyNamePair> (ref arrTypes, counter + 1);
                    arrTypes[counter] = new BomDbKeyNamePair( id, strRows1 );
                    counter++;
                }

                odbcReader.Close();
            }
            return arrTypes;
        }

        /*******************************************************************
         * Fills the template array from a database for all report templates of a given report type
         ******************************************************************/
        public static BomDbKeyNamePair[] GetTemplatesByType( eReportLocation location, int type )
        {
            BomDbKeyNamePair[] arrTemplates = new BomDbKeyNamePair[0];
            using( OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key],RunName FROM ReportTemplates WHERE Type=" + type.ToString() + " ORDER BY RunName";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );

                OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                int counter = 0;
                while(odbcReader.Read())
                {
                    int id = -1;
                    string strRows1 = "";
                    if (!odbcReader.IsDBNull(0))
                        id = odbcReader.GetInt32(0);
                    if (!odbcReader.IsDBNull(1))
                        strRows1 = odbcReader[1].ToString();

                    // get potential header for template

                    string cmdHeaderExists = "SELECT [Key] FROM ReportTemplates WHERE Data=" + id.ToString() + " AND ReportHeader=-1";
                    OdbcCommand   HeaderExistsCommand = new OdbcCommand(cmdHeaderExists, myConnection );
                    OdbcDataReader HeaderExistsReader = HeaderExistsCommand.ExecuteReader();
                    // A template is added only when the header query returns no row.
                    if (!HeaderExistsReader.Read())
                    {
                        Array.Resize<BomDbKeyNamePair> (ref arrTemplates, counter + 1);
                        arrTemplates[counter] = new BomDbKeyNamePair( id, strRows1 );
                        counter++;
                    }
                }

                odbcReader.Close();
            }
            return arrTemplates;
        }

        /*******************************************************************
         * Fills the template array from a database for all report templates of a given report type
         ******************************************************************/
        public static BomDbKeyNamePair[] GetTemplatesList( eReportLocation location )
        {
            BomDbKeyNamePair[] arrTemplates = new BomDbKeyNamePair[0];
            using( OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key],RunName FROM ReportTemplates ORDER BY RunName";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );

                OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
                int counter = 0;
                while(odbcReader.Read())
                {
                    int id = -1;
                    string strFields1 = "";
                    if (!odbcReader.IsDBNull(0))
                        id = odbcReader.GetInt32(0);
                    if (!odbcReader.IsDBNull(1))
                        strFields1 = odbcReader[1].ToString();

                    // get potential header for template
                    string cmdHeaderExists = "SELECT [Key] FROM ReportTemplates WHERE Data=" + id.ToString() + " AND ReportHeader=-1";
                    OdbcCommand   HeaderExistsCommand = new OdbcCommand(cmdHeaderExists, myConnection );
                    OdbcDataReader HeaderExistsReader = HeaderExistsCommand.ExecuteReader();
                    if (!HeaderExistsReader.Read())
                    {
                        Array.Resize<BomDbKeyNamePair> (ref arrTemplates, counter + 1);
                        arrTemplates[counter] = new BomDbKeyNamePair( id, strFields1 );
                        counter++;
                    }

                }

                odbcReader.Close();
            }
            return arrTemplates;
        }

        /*******************************************************************
         * Retrieves data with the given key from either the external
         * world or the local database
         ******************************************************************/
        private static void getTemplateByKey( eReportLocation location, int nKey, ref Template template )
        {
            if( nKey < 0 ) return;
            switch( location )
            {
                case eReportLocation.kAdvance:
                    (m_advanceProject as IAdvanceProjectAccess).getTemplateByKey( ref nKey, template );
                    break;
                case eReportLocation.kUser:
                    (m_userProject as IUserProjectAccess).getTemplateByKey( ref nKey, template );
                    break;
                case eReportLocation.kProject:
                    if( null != m_project ) {
                        (m_project as IProject).getTemplateByKey( nKey, template );
                    }
                    break;
            }
        }

      /// <summary>
      /// Category is preset to -1, which is the result if the lookup leaves it unchanged, and a
      /// negative type key returns -1 without any lookup. When no project is registered, a project
      /// location falls back to the advance access object.
      /// </summary>
      public static int getTemplateCategory( eReportLocation location, int lReportTypeKey )
      {
        if( lReportTypeKey < 0 ) return -1;

        ReportType aType = new ReportTypeClass();
        aType.Category = -1;

        switch( location ) {
          case eReportLocation.kAdvance:
            (m_advanceProject as IAdvanceProjectAccess).getReportTypeByKey( ref lReportTypeKey, aType );
            break;
          case eReportLocation.kUser:
            (m_userProject as IUserProjectAccess).getReportTypeByKey( ref lReportTypeKey, aType );
            break;
          case eReportLocation.kProject:
            if( null != m_project ) {
              ( m_project as IProject ).getReportTypeByKey( lReportTypeKey, aType );
            } else {
              ( m_advanceProject as IAdvanceProjectAccess ).getReportTypeByKey( ref lReportTypeKey, aType );
            }
            break;
        }

        return aType.Category;
      }

        /*******************************************************************
         * Retrieves data with the given name from either the external
         * world or the local database
         ******************************************************************/
        public static void getTemplateByName( eReportLocation location, string strName, ref Template template )
        {
            switch( location )
            {
                case eReportLocation.kAdvance:
                    (m_advanceProject as IAdvanceProjectAccess).getTemplateByName( ref strName, template );
                    break;
                case eReportLocation.kUser:
                    (m_userProject as IUserProjectAccess).getTemplateByName( ref strName, template );
                    break;
                case eReportLocation.kProject:
                    if( null != m_project ) {
                        (m_project as IProject).getTemplateByName( strName, template );
                    }
                    break;                  
                default:
                    break;
            }
        }

      /// <summary>
      /// Returns "" when no project is registered or the key is 0 or less, so key 0 never triggers
      /// a lookup.
      /// </summary>
      public static string getModelExtractFileName( int keyMExtract )
      {
        string strModelExtractFileName = "";
        if( null != m_project && keyMExtract > 0 )
        {
            ModelExtract pExtract = new ModelExtractClass();
            m_project.getModelExtractByKey(keyMExtract, pExtract);
            strModelExtractFileName = pExtract.sFilenameOrURL;
        }
        return strModelExtractFileName;

      }

      /// <summary>
      /// Lists the model extracts ordered by Date. A NULL SelectionApplication gives "". A key that
      /// is not in ModelSelectionAppDic gives null, because TryGetValue sets its out argument to
      /// null on a miss. The date is taken as the text of the database value.
      /// </summary>
      public static BomDbModelExtractData[] getModelExtractList()
      {
        BomDbModelExtractData[] arrModelExtractData = new BomDbModelExtractData[0];

      using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kPROJECT ) ) )
        {
          myConnection.Open();
          string sqlQuery = "SELECT [Key],FileName,SelectionApplication,Date FROM ModelExtracts ORDER BY [Date]";
          OdbcCommand singleQueryCmnd = new OdbcCommand(sqlQuery, myConnection );

          OdbcDataReader dataReader = singleQueryCmnd.ExecuteReader();
          int counter = 0;
          while(dataReader.Read())
          {
            int tKey = -1;
            string tName = "";
            int tAppKey = -1;
            string tApp = "";
            string tDate = "";

            if (!dataReader.IsDBNull(0))
              tKey = dataReader.GetInt32(0);
            if (!dataReader.IsDBNull(1))
              tName = dataReader[1].ToString();
            if (!dataReader.IsDBNull(2))
            {
                tAppKey = dataReader.GetInt32(2);
                // The dictionary is filled only by fillModelSelectionAppDic; when it is empty,
                // every application name here comes out null.
                ModelSelectionAppDic.TryGetValue( tAppKey, out tApp );
            }
            if (!dataReader.IsDBNull(3))
              tDate = dataReader[3].ToString();

            Array.Resize<BomDbModelExtractData> (ref arrModelExtractData, counter + 1);
            arrModelExtractData[counter] = new BomDbModelExtractData( tKey, tName, tApp, tDate );
            counter++;
          }
          dataReader.Close();
        }
        return arrModelExtractData;
      }

        /*******************************************************************
         * Saves the template either to the index, project or user database
         * Returns the unique key of the template
         ******************************************************************/
        public static int SaveTemplate( eReportLocation location, string templateXml, int reportTypeKey, string templateRunName, int nKey )
        {
            int nNewKey = -1;
            long size = 61440;
            // Length counts UTF-16 characters and not bytes.
            if( templateXml.Length < 5 * size ) {
                Template template = new TemplateClass();
                template.Key = nKey;
                template.Data = -1;
                template.Category = reportTypeKey;
                template.PageFooter = -1;
                template.PageFooter = -1;
                template.ReportFooter = -1;
                template.ReportHeader = -1;
                template.sRunName = templateRunName;
                template.Xml = templateXml;

                int retVal = 0;
                switch( location )
                {
                    case eReportLocation.kAdvance:
                        template.SaveToAdvance( m_userProject, out retVal );
                        break;
                    case eReportLocation.kUser:
                        template.SaveToUser( m_userProject, out retVal );
                        break;
                    case eReportLocation.kProject:
                        if( null != m_project ) {
                            // The report type is read from the user database by key and copied
                            // into the project through SaveReportType before the template is
                            // saved, so the project holds the type the template refers to.
                            int nKeyType = template.Category;
                            ReportType aType = new ReportTypeClass();
                            (m_userProject as IUserProjectAccess).getReportTypeByKey(ref nKeyType, aType);
                            SaveReportType(aType, location);
                            template.Save(m_project, ref retVal );
                        }
                        break;
                }

                if( 1 == retVal ) nNewKey = template.Key;
            }
            else
            {
                // getPrompt falls back to the given English text when the prompt number is not
                // loaded.
                string strAlert = string.Format( getPrompt( 27140, "Template '{0}' was not saved because it's size exceed the storage capacity!"), templateRunName );
                System.Windows.Forms.MessageBox.Show( strAlert, getPrompt( 27060, "Save template"), MessageBoxButtons.OK, MessageBoxIcon.Hand );
            }
            return nNewKey;
        }

        /*******************************************************************
         * Loads the template either from the world or the local database
         * Returns the xml structure of the template
         ******************************************************************/
        public static void loadTemplate( eReportLocation _location, int _nTemplateKey, out string _strTemplateRunName, out int _nReportTypeKey, out string _strReportDefinitionXml, out int _nReportCategory )
        {
            Template template = new TemplateClass();
            getTemplateByKey( _location, _nTemplateKey, ref template );

            _strTemplateRunName = template.sRunName;
            _strReportDefinitionXml = template.Xml;
            _nReportTypeKey = template.Category;
            _nReportCategory = getTemplateCategory(_location, template.Category);
        }

#region Misc Functions

        /// <summary>
        /// Acts only for the project location. It inserts the type with its existing Key, its name
        /// with quotes doubled, and its Category, but only when no ReportTypes row already has that
        /// Key; an existing row is left as it is.
        /// </summary>
        private static void SaveReportType( ReportType repType, eReportLocation location )
        {
            if( location != eReportLocation.kProject ) return;
            bool bReopenProject = false;
            // If it already exists, just overwrite. If not, we have to save.
            using(OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) )) {
                myConnection.Open();

                // 1: Check whether this type already exists in the ReportType database
                string odbcCommand = "SELECT [Key] FROM ReportTypes WHERE [Key]=" + repType.Key.ToString();
                OdbcCommand odbcCmnd = new OdbcCommand( odbcCommand, myConnection );
                OdbcDataReader odbcReader = odbcCmnd.ExecuteReader();
                // Read returns true when at least one row matched, so this is an existence check;
                // the reader is closed before the next command runs on the same connection.
                bool bExists = odbcReader.Read();
                odbcReader.Close();

                if( !bExists ) {
                    // 2: Save the report type data to the database
                    string name = repType.sRunName.Replace("'", "''");
                    odbcCommand = "INSERT INTO ReportTypes ([Key],[RunName],[Category]) VALUES (" + repType.Key.ToString() +
                        ", '" + name + "', " + repType.Category.ToString() + ")";
                    odbcCmnd = new OdbcCommand( odbcCommand, myConnection );

                    try
                    {
                        odbcCmnd.ExecuteNonQuery();
                        // The flag is set only after a successful insert; an insert failure is
                        // written to the console and the project is not reopened.
                        bReopenProject = true;
                    }
                    catch( System.Exception e )
                    {
                        Console.WriteLine( e.Message );
                    }
                }
            }
            // Runs after the using block has disposed of the ODBC connection, and reopens the
            // database of the registered project object.
            if(bReopenProject) {
                m_project.reopenDatabase();
            }
        }


        /*******************************************************************
         * Fills the collection with UPS tokens (class 'Token format') 
         ******************************************************************/
        public static DataRowCollection LoadTokensFormatFromValvonixProject( string strTableName )
        {
            DataTable tokensTable = new DataTable();
            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kADVANCE ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key],DisplayText,OutputFormat FROM " + strTableName +" ORDER BY DisplayText";
                OdbcDataAdapter DAdapter = new OdbcDataAdapter(sqlComand, myConnection );

                DAdapter.Fill(tokensTable);
            }
            return tokensTable.Rows;
        }

        /// <summary>
        /// ODBC uses positional '?' placeholders, so the parameter name does not matter; only its
        /// order does. The method returns "" when no row matches or Value is NULL, and a null key
        /// is searched as "".
        /// </summary>
        private static string ReadDefaultStr( string defaultName )
        {
            string retString="";
            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kCONFIG ) ) )
            {
                myConnection.Open();
    			string sqlComand = "SELECT [Key], [Value] FROM Default_STR WHERE [Key] = ?" ;

                OdbcCommand command = new OdbcCommand( sqlComand, myConnection);
                command.Parameters.AddWithValue( "@key", defaultName ?? "" );
                OdbcDataReader reader = command.ExecuteReader();
                if(reader.Read())
                    if(!reader.IsDBNull(1))
                        retString = reader.GetString(1);
                reader.Close();
            }
            return retString;
        }

        /// <summary>
        /// Returns 0 when no row matches. When several rows match, the loop keeps the value of the
        /// last row. Any exception, including a failure to open the connection or a NULL Value, is
        /// swallowed and leaves whatever value was read before it.
        /// </summary>
        private static int ReadDefaultINT( string sKey)
        {
            int nValue = 0;
            string strTable = "Default_INT";
            string strSql = "SELECT " + strTable + ".Value FROM " + strTable + " WHERE " + strTable + ".Key = ?";

            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kCONFIG ) ) ) {
                OdbcCommand command = new OdbcCommand( strSql, myConnection );
                command.Parameters.AddWithValue( "@key", sKey ?? "" );
                try
                {
                    myConnection.Open();
                    OdbcDataReader reader = command.ExecuteReader();
                    while(reader.Read())
                    {
                        nValue = reader.GetInt32( 0 );
                    }
                    reader.Close();
                }
                catch( Exception )
                {
                }
            }
            
            return nValue;
        }

        /// <summary>
        /// Finds the first token whose DataField equals tokenName and returns its RunName, or null
        /// when none matches or the name is empty. tokens must not be null when the name is not
        /// empty.
        /// </summary>
        public static string GetTokenDisplayString( string tokenName, ref DataRowCollection tokens )
        {
            string tokenDisplay = null;

            if( !string.IsNullOrEmpty(tokenName) )
            {
                foreach( DataRow dr in tokens )
                {
                    // DBNull is not null, so this check passes for a DBNull DataField, which
                    // ToString then turns into "".
                    if( dr["DataField"] != null ) {
                        string tokenDataField = dr["DataField"].ToString();
                        string tokenStrToCompare = tokenName;

                        //Strip possible table names
                        if( tokenDataField.IndexOf( ".." ) >= 0 ) {
                            int lastPos = tokenDataField.LastIndexOf( "/" );
                            if( lastPos >= 0 ) {
                                tokenDataField = tokenDataField.Substring( lastPos + 1 );
                            }
                        }

                        if( tokenStrToCompare.IndexOf( ".." ) >= 0 )
                        {
                            int lastPos = tokenStrToCompare.LastIndexOf( "/" );
                            if( lastPos >= 0 )
                            {
                                tokenStrToCompare = tokenStrToCompare.Substring( lastPos + 1 );
                            }

                        }

                        if( tokenDataField == tokenStrToCompare ) {
                            tokenDisplay = dr["RunName"].ToString();
                            break;
                        }
                    }
                }
            }
            return tokenDisplay;
        }

        /// <summary>
        /// Matches RunName exactly, with case, and returns the DataField of the first match; a
        /// DBNull DataField gives "". It returns null when nothing matches or the display string is
        /// empty.
        /// </summary>
        public static string GetTokenByDisplayString( string tokenDisplay, ref DataRowCollection tokens )
        {
            string tokenName = null;
            if( !string.IsNullOrEmpty(tokenDisplay) )
            {
                foreach( DataRow dr in tokens )
                {
                    if( dr["RunName"] != null && dr["RunName"].ToString() == tokenDisplay )
                    {
                        tokenName = dr["DataField"].ToString();
                        break;
                    }
                }
            }
            return tokenName;
        }

        /*******************************************************
         * Check whether the requested template name is used for
         * an existing template in the report names database
         * returns the key of the report that already exists
         * returns -1 if no name conflict was found
         ******************************************************/
        public static int templateNameExists(eReportLocation location, string reportName )
        {
            int retVal = -1;
            reportName = reportName.Replace("'", "''");
            using(OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) ) {
                myConnection.Open();
                string sqlQuery = "SELECT [Key] FROM ReportTemplates WHERE Runname='" + reportName + "'";
                OdbcCommand singleQueryCmnd = new OdbcCommand(sqlQuery, myConnection );

                OdbcDataReader dataReader = singleQueryCmnd.ExecuteReader();
                if(dataReader.Read())
                {
                    if (!dataReader.IsDBNull(0))
                        retVal = dataReader.GetInt32(0);
                }
                dataReader.Close();
            }
            return retVal;
        }
#endregion 

        /***********************************************************
         * Check whether the requested template is referenced by reports
         ***********************************************************/
        public static bool IsTemplateReferencedByReports( int nTemplateKey )
        {
            bool isReferenced = false;
            // 1: check whether a report in the project references this template
            using( OdbcConnection conn = new OdbcConnection( DataSources.getDBConnectionString( (eDSN) eDSN.kPROJECT ) ) ) {
                conn.Open();
                string sqlCmnd = "SELECT [Key] FROM Reports WHERE ReportTemplate=" + nTemplateKey.ToString();
                OdbcCommand command = new OdbcCommand( sqlCmnd, conn );
                OdbcDataReader reader = command.ExecuteReader();
                isReferenced = reader.Read();
                reader.Close();
            }
            return isReferenced;
        }

        /***********************************************************
         * Remove the requested template, its data template and its
         * xml data from the database.
         * Canceled if a project report references the template.
         ***********************************************************/
        public static bool RemoveTemplateFromDatabase( eReportLocation location, int templateNewKey )
        {
            string prompt3 = getPrompt( 27108, "Referenced by a report - delete canceled" );

            using( OdbcConnection conn = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) ) {
                conn.Open();
                string sqlCmnd = "select RunName,ReportHeader,PageHeader,ReportFooter,PageFooter,Data,Xml from ReportTemplates Where Key=" + templateNewKey.ToString();
                OdbcCommand command = new OdbcCommand( sqlCmnd, conn );
                OdbcDataReader reader = command.ExecuteReader();
                if( reader.Read() ) {
                    // RunName, Data and Xml must be non-NULL, because these typed reads throw on
                    // NULL.
                    string strTemplateName = reader.GetString( 0 );
                    int nData = reader.GetInt32( 5 );
                    int nXmlDataKey = reader.GetInt32( 6 );
                    // The reader is closed here, before further commands use the same connection.
                    reader.Close();
                    // make sure template is not referenced at all   
                    if( ( location == eReportLocation.kProject ) && IsTemplateReferencedByReports( templateNewKey ) ) {
                        System.Windows.Forms.MessageBox.Show( prompt3, strTemplateName );
                        return false;
                    }

                    if( nData > 0 ) {
                        if( ( location == eReportLocation.kProject ) && IsTemplateReferencedByReports( nData ) ) {
                            System.Windows.Forms.MessageBox.Show( prompt3, strTemplateName );
                            return false;
                        }
                        sqlCmnd = "DELETE FROM ReportTemplates WHERE [Key]=" + nData.ToString();
                        command = new OdbcCommand( sqlCmnd, conn );
                        try {
                            if( conn.State != ConnectionState.Open ) conn.Open();
                            command.ExecuteNonQuery();
                        }
                        catch( System.Exception e ) {
                            Console.WriteLine( e.Message );
                            return false;
                        }
                    }

                    sqlCmnd = "DELETE FROM XmlData WHERE [Key]=" + nXmlDataKey.ToString();
                    command = new OdbcCommand( sqlCmnd, conn );
                    try {
                        if( conn.State != ConnectionState.Open ) conn.Open();
                        command.ExecuteNonQuery();
                    }
                    catch( System.Exception e ) {
                        Console.WriteLine( e.Message );
                        return false;
                    }
                    // remove data
                    sqlCmnd = "DELETE FROM ReportTemplates WHERE [Key]=" + templateNewKey.ToString();
                    command = new OdbcCommand( sqlCmnd, conn );
                    try {
                        if( conn.State != ConnectionState.Open ) conn.Open();
                        command.ExecuteNonQuery();
                    }
                    catch( System.Exception e ) {
                        Console.WriteLine( e.Message );
                        return false;
                    }
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Every exception, including a failure to open the connection, is swallowed, so the caller
        /// cannot tell whether the row was deleted.
        /// </summary>
        public static void removeModelExtractRecord( int keyMExtract )
        {
            string sqlCmnd = "DELETE FROM ModelExtracts WHERE [Key]= " + keyMExtract.ToString();
            using( OdbcConnection conn = new OdbcConnection( DataSources.getDBConnectionString( (eDSN) eDSN.kPROJECT ) ) ) {
                OdbcCommand command = new OdbcCommand( sqlCmnd, conn );
                try {
                    conn.Open();
                    command.ExecuteNonQuery();
                }
                catch( Exception ) {
                }
            }
        }

        /***********************************************************
         * Returns the type that a report belongs to based
         * on the template key
         ***********************************************************/
        public static BomDbKeyNamePair getTypeOfTemplate( eReportLocation location, int templateKey )
        {
            BomDbKeyNamePair typeKey = new BomDbKeyNamePair( -1, "error" );
            using(OdbcConnection odbcConnection = new OdbcConnection( getConnectionStringFromReportLocation( location )) ) {
                odbcConnection.Open();
                string sqlQuery = "select Type from ReportTemplates Where Key=" + templateKey;
                OdbcCommand singleQueryCmnd = new OdbcCommand(sqlQuery, odbcConnection );
                OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
                if(odbcReader.Read())
                    if( !odbcReader.IsDBNull( 0 ) )
                        typeKey.id = odbcReader.GetInt32( 0 );
                odbcReader.Close();

                sqlQuery = "SELECT RunName FROM ReportTypes WHERE [Key]=" + typeKey.id;
                singleQueryCmnd = new OdbcCommand(sqlQuery, odbcConnection );
                odbcReader = singleQueryCmnd.ExecuteReader();
                if(odbcReader.Read())
                    if( !odbcReader.IsDBNull( 0 ) )
                        typeKey.Name = odbcReader.GetString( 0 );
                odbcReader.Close();
            }
            return typeKey;
        }

        /***********************************************************
         * Returns the category key that a report belongs to based
         * on the template key
         ***********************************************************/
        public static int getCategoryOfTemplate( eReportLocation location, int templateKey )
        {
            int categoryKey = -1;
            using(OdbcConnection odbcConnection = new OdbcConnection( getConnectionStringFromReportLocation( location )) ) {
                odbcConnection.Open();

                string sqlQuery = "SELECT [Type] FROM ReportTemplates WHERE [Key]=" + templateKey;
                OdbcCommand singleQueryCmnd = new OdbcCommand(sqlQuery, odbcConnection );
                OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
                int typeKey = -1;
                if(odbcReader.Read())
                    if( !odbcReader.IsDBNull( 0 ) )
                        typeKey = odbcReader.GetInt32( 0 );
                odbcReader.Close();

                sqlQuery = "SELECT Category FROM ReportTypes WHERE [Key]=" + typeKey;
                singleQueryCmnd = new OdbcCommand(sqlQuery, odbcConnection );
                odbcReader = singleQueryCmnd.ExecuteReader();
                if(odbcReader.Read())
                    if( !odbcReader.IsDBNull( 0 ) )
                        categoryKey = odbcReader.GetInt32( 0 );
                odbcReader.Close();
            }
            return categoryKey;
        }

        /// <summary>
        /// Looks the type up by name in the chosen location. A Key of -1 after the lookup is taken
        /// as "not found", and the type is then saved there with the given name and category. The
        /// method returns the type's Key, which is the key assigned by the save when a new type was
        /// created.
        /// </summary>
        public static int CreateReportType( eReportLocation location, int templateType, string templateTypeName, int templateCategory)
        {
            // search for report type in the project, if not found create
            ReportType targetType = new ReportTypeClass();
            switch( location )
            {
                case eReportLocation.kAdvance:
                    (m_advanceProject as IAdvanceProjectAccess).getReportTypeByName( ref templateTypeName, targetType );
                    break;
                case eReportLocation.kUser:
                    (m_userProject as IUserProjectAccess).getReportTypeByName( ref templateTypeName, targetType );
                    break;
                case eReportLocation.kProject:
                    (m_project as IProject).getReportTypeByName( templateTypeName, targetType );
                    break;
            }	

            if( targetType.Key == -1 )
            {
                targetType.Category = templateCategory;
                targetType.sRunName = templateTypeName;
                int results = -1;
                switch( location )
                {
                    case eReportLocation.kAdvance:
                        targetType.SaveToAdvance( m_userProject, ref results );
                        break;
                    case eReportLocation.kUser:
                        targetType.SaveToUser( m_userProject, ref results );
                        break;
                    case eReportLocation.kProject:
                        targetType.Save( m_project, ref results );
                        break;

                }		
            }
            return targetType.Key;
        }


        /// <summary>
        /// Reads the source template row and builds an UPDATE for the target key. The SET list
        /// holds each non-NULL column from "Deutsch" onward, in result order, with quotes doubled.
        /// For example, if the row has Deutsch = 'Blech', a following column X = NULL and then Y =
        /// 'a''b' for a target key 7, the result is "Update [ReportTemplates] SET [Deutsch] =
        /// 'Blech',[Y] = 'a''''b' WHERE [Key] = 7". Columns before "Deutsch" are skipped, and the
        /// result is null when no column has exactly that name.
        /// </summary>
        public static string buildUpdateReportTranslationSQL( eReportLocation location, int _sourceKey, int _targetKey )
        {
          using(OdbcConnection odbcConnection = new OdbcConnection( getConnectionStringFromReportLocation( location )) ) 
          {
            odbcConnection.Open();
            string sqlQuery = "SELECT * FROM ReportTemplates WHERE [Key] =" + _sourceKey.ToString();
            OdbcCommand singleQueryCmnd = new OdbcCommand(sqlQuery, odbcConnection );
            OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
            odbcReader.Read();		

            string updateSQL = "Update [ReportTemplates] SET ";
            int indexFirstKey = -1;
            bool bFirst=true;
            for(int i = 0; i < odbcReader.FieldCount; i++)
            {
                if( indexFirstKey == -1 )
                {
                    // The name match is case-sensitive, so a column named "deutsch" does not start
                    // the copy.
                    if (string.Compare(odbcReader.GetName(i),"Deutsch") == 0 )
                        indexFirstKey = i;
                    else
                        continue;
                }

                if (!odbcReader.IsDBNull(i))
                {
                    if(!bFirst)
                        updateSQL += ',';
                    else
                        bFirst=false;

                    updateSQL += '[';
                    updateSQL += odbcReader.GetName(i) + "] = ";
                    updateSQL += "'";
                    // Every copied column is read with GetString, so columns from "Deutsch" onward
                    // must hold text.
                    string str = odbcReader.GetString(i);
                    updateSQL += str.Replace("'", "''");
                    updateSQL += "'";
                }
            }

            updateSQL += " WHERE [Key] = ";
            updateSQL += _targetKey.ToString();

            odbcReader.Close();
            if (indexFirstKey != -1)
                return updateSQL;
          }
            return null;
        }

        /// <summary>
        /// Runs each statement on one shared connection. A statement that throws is skipped and the
        /// loop goes on with the next, so one failure does not stop the rest.
        /// </summary>
        public static void copyReportTranslation( eReportLocation location, string[] updSQLArr )
        {
          using(OdbcConnection odbcConnection = new OdbcConnection( getConnectionStringFromReportLocation( location )) ) 
          {
              odbcConnection.Open();
              foreach(string updSQL in updSQLArr)
              {
                  OdbcCommand singleQueryCmnd = new OdbcCommand(updSQL, odbcConnection );
                  try
                  {
                    singleQueryCmnd.ExecuteNonQuery();
                  }
                  catch
                  {
                    string strError = "ERROR copying translation\n UPDATE SQL=";
                    strError += updSQL;
                  }
              }
          }
        }

        /// <summary>
        /// An empty type array returns before any connection is opened. For types {3, 5}, the
        /// statement is "DELETE FROM [ReportTemplates] WHERE ([Type]=3 OR [Type]=5) AND
        /// [ReportHeader]&lt;&gt;-1". Errors are written to the console and not passed on.
        /// </summary>
        public static void deleteOldRptOnDrawing( eReportLocation location, int[] typeArr )
        {
            if( 0 == typeArr.Length ) return;
            using( OdbcConnection myConnection = new OdbcConnection( getConnectionStringFromReportLocation( location ) ) )
            {
                myConnection.Open();
    			string sqlComand = "DELETE FROM [ReportTemplates] WHERE ([Type]=";

                int i;
                for(i = 0; i < typeArr.Length; i++)
                {
                    if(i != 0)
                        sqlComand += " OR [Type]=";
                    sqlComand += typeArr[i];
                }
                // The type conditions are grouped in parentheses, so the header condition applies
                // to every type.
                sqlComand += ") AND [ReportHeader]<>-1";
                OdbcCommand   odbcCommand = new OdbcCommand(sqlComand, myConnection );
                try
                {
                    odbcCommand.ExecuteNonQuery();
                }
                catch(System.Exception e)
                {
                    Console.WriteLine( e.Message );
                }
            }
        }

      /// <summary>
      /// An existing file path that differs from the one last registered creates and registers a
      /// new project object; the same path keeps the current one. A path to a missing file clears
      /// m_project.
      /// </summary>
      public static void Init( string projectFullPathName )
      {
        if( File.Exists( projectFullPathName ) ) {
          if( projectFullPathName != m_strProjectDatabaseName ) {
            DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kADVANCE );
            m_project = new ProjectClass();
            m_project.registProject( projectFullPathName );

            m_strProjectDatabaseName = projectFullPathName;
          }
        } else {
          m_project = null;
        }

        // Everything below runs only on the first call, since the access objects are set right
        // after this check.
        if( null != m_advanceProject )
          return;

        m_advanceProject = new AdvanceProjectAccessClass();
        m_userProject = new UserProjectAccessClass();

        using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString((eDSN) eDSN.kTEMPLATE ) ) ) {         
          myConnection.Open();
          string sqlQuery = "SELECT [Key],RunName FROM TemplateReportObjects ORDER BY [Key]";
          OdbcCommand objCommand = new OdbcCommand( sqlQuery, myConnection );
          OdbcDataReader objReader = objCommand.ExecuteReader();
          // The rows come ordered by Key, and the loop stops at the first key above 26. Key n goes
          // to index n - 1, so key 3 goes to index 2; a key of 0 or less would throw
          // IndexOutOfRangeException. Slots with no matching key stay null.
          SteelObjectNames = new string[ 26 ];
          while( objReader.Read() ) {
            if(( ! objReader.IsDBNull( 0 ) ) && ( ! objReader.IsDBNull( 1 ) ) ) {
              int id = objReader.GetInt32( 0 );
              if( id > 26 ) break;
              SteelObjectNames[ id - 1 ] = objReader.GetString( 1 );
            }
          }
          objReader.Close();
        }

        // Later calls return before this point, so fillModelSelectionAppDic runs here only on the
        // first Init. That call fills nothing when the first Init had no project, unless
        // fillModelSelectionAppDic is called again later.
        ReadPrompts();
        fillModelSelectionAppDic();
      }

      /// <summary>
      /// Loads the GUI prompts numbered 27000 to 27199 only once; rows with NULL text are skipped.
      /// A duplicate ErrorNumber would make Dictionary.Add throw ArgumentException.
      /// </summary>
      public static void ReadPrompts()
      {
        if( PromptsDic.Count > 0 ) return;
        using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kERROR_MESSAGES ) ) ) {
          myConnection.Open();
          string strSql = "SELECT ErrorNumber,ErrorText FROM ErrorMessages WHERE ErrorClass='GUI' AND ErrorType = 'PRP' AND ErrorNumber>=27000 AND ErrorNumber<27200";
          OdbcCommand odbcCommand = new OdbcCommand( strSql, myConnection );
          OdbcDataReader odbcReader = odbcCommand.ExecuteReader();
          while( odbcReader.Read() ) {
            if( !odbcReader.IsDBNull( 1 ) ) {
              PromptsDic.Add( odbcReader.GetInt32( 0 ), odbcReader.GetString( 1 ) );
            }
          }
          odbcReader.Close();
        }
      }

      /// <summary>
      /// Does nothing when the dictionary is already filled, no project is registered, or the
      /// project connection string is empty. Rows with NULL RunName are skipped.
      /// </summary>
      public static void fillModelSelectionAppDic()
      {
        if( ModelSelectionAppDic.Count != 0 || null == m_project ) return;

        string strConnection = DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kPROJECT );
        if( string.IsNullOrEmpty( strConnection ) ) return;

        using( OdbcConnection odbcConnection = new OdbcConnection( strConnection ) ) {
          odbcConnection.Open();
          string strSql = "SELECT [Key], RunName FROM ModelSelectionApplications;";
          OdbcCommand singleQueryCmnd = new OdbcCommand( strSql, odbcConnection );

          OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
          while( odbcReader.Read() ) {
            if( !odbcReader.IsDBNull( 1 ) ) {
              ModelSelectionAppDic.Add( odbcReader.GetInt32( 0 ), odbcReader.GetString( 1 ) );
            }
          }
          odbcReader.Close();
        }
      }

      /// <summary>
      /// Returns the default text when the prompt number was not loaded, for example when
      /// ReadPrompts has not run yet.
      /// </summary>
      public static string getPrompt( int _key, string _strDefault )
      {
        string _sResult = _strDefault;
        if( PromptsDic.ContainsKey( _key ) )
          PromptsDic.TryGetValue( _key, out _sResult );
        return _sResult;
      }

      /// <summary>
      /// Uses ProfileTypeClass.getClass first. When that gives an empty string, the method takes
      /// the characters before the first digit, trims them and looks them up in
      /// ProfileTypeClassDefinition, returning its second column. For example, "HEA 200" gives "HEA
      /// ", which is trimmed to "HEA". A name that starts with a digit gives an empty prefix, so no
      /// query runs and the empty class name is returned.
      /// </summary>
      public static string getProfileTypeClass( string _sectionName )
      {
        string _sClassName;
        _sClassName = ProfileTypeClass.getClass( _sectionName );
        if( _sClassName.Length == 0 ) {
          string _strType = "";
          for( int i=0; i<_sectionName.Length; i++ ) {
            if( char.IsDigit( _sectionName[i] ) )
              break;
            _strType += _sectionName[i];
            }
          if( _strType.Length != 0 ) {
            _strType = _strType.Trim();
            using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kPROFILES ) ) ) {
              myConnection.Open();
              string strSql = "SELECT * FROM ProfileTypeClassDefinition WHERE [TypeName] = ?";
              OdbcCommand singleQueryCmnd = new OdbcCommand( strSql, myConnection );
              singleQueryCmnd.Parameters.AddWithValue( "@typeName", _strType );
              OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
              if( odbcReader.Read() ) {
                if( !odbcReader.IsDBNull( 1 ) )
                  _sClassName = odbcReader.GetString( 1 );
              }
            }
          }
        }
        return _sClassName;
      }

      /// <summary>
      /// Chooses the web or flange file column. The rows are matched by the sign of each angle,
      /// which is -1, 0 or 1, and by the profile class. For example, angles -12.5 and 0 give
      /// AngleSign1 = -1 and AngleSign2 = 0. When no row matches the class, the query is run again
      /// with the class '#'. A NaN angle makes Math.Sign throw ArithmeticException.
      /// </summary>
      public static string getBeamSawBitmapFileName( bool bWeb, double dAngle1, double dAngle2, string strProfTypeClass )
      {
        string _sFileName = "";
        string strFilename = bWeb ? "[WebFileName]" : "[FlangeFileName]";
        string _strSql = "SELECT " + strFilename + " FROM [SawCutBitmaps] WHERE [AngleSign1] = " + Math.Sign( dAngle1 ).ToString() +
          " AND [AngleSign2] = " + Math.Sign( dAngle2 ).ToString() + " AND [ProfileTypeClass]= ?";
        using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kBITMAP ) ) ) {
          myConnection.Open();
          OdbcCommand singleQueryCmnd = new OdbcCommand( _strSql, myConnection );
          singleQueryCmnd.Parameters.AddWithValue( "@profTypeClass", strProfTypeClass ?? "" );
          OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();          
          // A matching row with a NULL file name gives "" and does not fall back to the '#' row;
          // the fallback runs only when no row matched.
          if(odbcReader.Read()) {
            if(!odbcReader.IsDBNull(0) )
              _sFileName = odbcReader.GetString(0);
          } else {
            _strSql = "SELECT " + strFilename + " FROM [SawCutBitmaps] WHERE [AngleSign1] = " + Math.Sign( dAngle1 ).ToString() +
              " AND [AngleSign2] = " + Math.Sign( dAngle2 ).ToString() + " AND [ProfileTypeClass]='#'";
            singleQueryCmnd = new OdbcCommand( _strSql, myConnection );
            odbcReader = singleQueryCmnd.ExecuteReader();
            if( odbcReader.Read() ) {
              if( !odbcReader.IsDBNull( 0 ) )
                _sFileName = odbcReader.GetString( 0 );
            }
          }
        }
        return _sFileName;
      }

      /// <summary>
      /// Starts from the fallback "UPS PRP " followed by the key. When several rows match, the last
      /// one wins. Any exception keeps the fallback text.
      /// </summary>
      public static string getUPSPrompt( long nKey )
      {
        string strResult = "UPS PRP " + nKey.ToString();

        string _strTable = "ErrorMessages";
        string _sql = "SELECT " + _strTable + ".ErrorText FROM " + _strTable + " WHERE " + _strTable + ".ErrorNumber = " + nKey + " AND " + _strTable + ".ErrorClass = 'UPS' AND " + _strTable + ".ErrorType = 'PRP'";

        using( OdbcConnection myConnection = new OdbcConnection( DataSources.getDBConnectionString( (DSCROOTSCOMLib.eDSN) eDSN.kERROR_MESSAGES ) ) ) {
          OdbcCommand singleQueryCmnd = new OdbcCommand( _sql, myConnection );
          try {
            myConnection.Open();
            OdbcDataReader odbcReader = singleQueryCmnd.ExecuteReader();
            while( odbcReader.Read() ) {
              strResult = odbcReader.GetString( 0 );
            }
            odbcReader.Close();
          }
          catch( Exception ) {
          }
        }
        return strResult;
      }

      /// <summary>
      /// Saves a report with status 1, the current local time, and the file name as both its path
      /// and its RunName. The save result is not returned to the caller.
      /// </summary>
      public static void SaveReport( int _Key, int _ModelExtractKey, int _TemplateKey, string _FileName )
      {
        Report report = new ReportClass();
        report.Key = _Key;
        report.ModelExtract = _ModelExtractKey;
        report.Template = _TemplateKey;
        report.sFilenameOrURL = _FileName;
        report.sRunName = _FileName;
        report.Status = 1;
        DateTime now = DateTime.Now;
        report.Date = now;
        int result = 0;
        report.Save( m_project, ref result );
      }
    }
}
