// Stand-in for the host's DSCROOTSCOMLib type library: the data source names (eDSN).
// Every member name the callers use is here. Names that mean the same data source share a value;
// DotNetRoots.DataSources maps each value to the SQLite file built from data/<DbName>/*.sql.
namespace DSCROOTSCOMLib
{
    public enum eDSN
    {
        // program-level rule database: rule tables, auto-connection tables, connection center (DbName "Rules")
        kRulesDatabase = 1,
        eAutoConnection = kRulesDatabase,
        // the connection manager reads ConnectionCenter_* and HRLDefinition under this name
        DSN_BOLTS_DETAILS = kRulesDatabase,
        // replication ranges (DevelopersIDs) (DbName "Rules")
        eReplicate = 2,

        // user-level database: user templates, mappings, user auto-connection profiles (DbName "User")
        kUSER = 3,
        kAddinDatabase = kUSER,
        // the copy dialog's "model" destination is the user database, the other choice the project
        dsn_MODEL = kUSER,

        // the active project's database (DbName "Project")
        kPROJECT = 4,
        kProjectDatabase = kPROJECT,
        dsn_ACTIVEPROJECT = kPROJECT,

        // program-level report data: DStV templates, template mappings (DbName "Advance")
        kADVANCE = 5,
        ADVANTAGESOFT = kADVANCE,

        // report template definitions (DbName "Template")
        kTEMPLATE = 6,

        // configuration defaults: Default_DBL, Default_INT, Default_STR (DbName "Config")
        kCONFIG = 7,
        DEFAULT_DBL = kCONFIG,
        eDSN_EC3JD = kCONFIG,
        eAutoConnectionConfig = kCONFIG,

        // prompts and messages: ErrorMessages (DbName "Messages")
        kERROR_MESSAGES = 8,
        eDSNerrorMessages = kERROR_MESSAGES,
        eErrorMessages = kERROR_MESSAGES,
        eDSNMessages = kERROR_MESSAGES,

        // profile catalogue: ProfileMasterTable, the section tables, ProfileTypeClassDefinition (DbName "Profiles")
        kPROFILES = 9,
        ProfileMasterTable = kPROFILES,
        eDSN_EUSection = kPROFILES,

        // materials: Material, strengths in N/mm2 (DbName "Materials"); both Material readers use it
        DSN_MATERIALS = 10,
        kDSN_Section = DSN_MATERIALS,

        // saw cut bitmaps (DbName "Bitmaps")
        kBITMAP = 11,

        // bolt catalogue: SetBolts, SetOfBolts, SetNutsBolts (DbName "Bolts")
        eDSN_EC3StdConnAccess = 12,
        SETSOFBOLTS = eDSN_EC3StdConnAccess,

        // Eurocode 3 design tables EC3_* (DbName "EC3")
        eDSN_SteelUnits = 13,

        // North-American design tables AISC_*, JointDesignResources (DbName "AISC")
        AISC_DataSource = 14,
        eConnectionDesignDSN = AISC_DataSource,
        eDSN_NA_DataSource = AISC_DataSource,
        eDSNEcclBoltsCoeff = AISC_DataSource,
    }
}
