// Stand-in for the host's DotNetRoots library: DataSources, the connection strings of the host databases.
// Each data source is a SQLite file reached through ODBC (unixODBC driver "SQLite3"). The build
// (stubs/HostTypeLibs/Databases.targets) makes data/db/<DbName>.sqlite from data/<DbName>/*.sql.
//
// How the files are found at run time, first match wins:
//   1. the environment variable HOST_DB_DIR (a folder holding the <DbName>.sqlite files);
//   2. a folder data/db found by walking up from this assembly's folder, then from the current folder
//      (a copy of the program inside the repository);
//   3. the repository's data/db as recorded into this assembly at build time (builds with
//      --artifacts-path put the binaries outside the repository).
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using DSCROOTSCOMLib;

namespace DotNetRoots
{
    public static partial class DataSources
    {
        /// <summary>The data source -> database name map (data/&lt;DbName&gt;/*.sql -> data/db/&lt;DbName&gt;.sqlite).
        /// Names that share a value in eDSN share the entry.</summary>
        static readonly Dictionary<eDSN, string> DbNames = new Dictionary<eDSN, string>
        {
            { eDSN.kRulesDatabase, "Rules" },        // also eAutoConnection, DSN_BOLTS_DETAILS
            { eDSN.eReplicate, "Rules" },
            { eDSN.kUSER, "User" },                  // also kAddinDatabase, dsn_MODEL
            { eDSN.kPROJECT, "Project" },            // also kProjectDatabase, dsn_ACTIVEPROJECT
            { eDSN.kADVANCE, "Advance" },            // also ADVANTAGESOFT
            { eDSN.kTEMPLATE, "Template" },
            { eDSN.kCONFIG, "Config" },              // also DEFAULT_DBL, eDSN_EC3JD, eAutoConnectionConfig
            { eDSN.kERROR_MESSAGES, "Messages" },    // also eDSNerrorMessages, eErrorMessages, eDSNMessages
            { eDSN.kPROFILES, "Profiles" },          // also ProfileMasterTable, eDSN_EUSection
            { eDSN.DSN_MATERIALS, "Materials" },     // also kDSN_Section
            { eDSN.kBITMAP, "Bitmaps" },
            { eDSN.eDSN_EC3StdConnAccess, "Bolts" }, // also SETSOFBOLTS
            { eDSN.eDSN_SteelUnits, "EC3" },
            { eDSN.AISC_DataSource, "AISC" },        // also eConnectionDesignDSN, eDSN_NA_DataSource, eDSNEcclBoltsCoeff
        };

        /// <summary>The ODBC connection string of a data source. NoCreat: a database that was not built
        /// fails to open instead of appearing empty.</summary>
        public static string getDBConnectionString(eDSN dsn)
        {
            return "Driver=SQLite3;Database=" + getDBFilePath(dsn) + ";NoCreat=1;";
        }

        /// <summary>The SQLite file of a data source: the file registered for it, else its built file.</summary>
        public static string getDBFilePath(eDSN dsn)
        {
            string registered;
            if (s_registeredFiles.TryGetValue(dsn, out registered))
                return registered;
            return Path.Combine(DatabaseDirectory, DbNames[dsn] + ".sqlite");
        }

        static readonly Dictionary<eDSN, string> s_registeredFiles = new Dictionary<eDSN, string>();

        /// <summary>Makes a database file the data source (the host registering a project's database).</summary>
        public static void registerDBFile(eDSN dsn, string databaseFile)
        {
            s_registeredFiles[dsn] = Path.GetFullPath(databaseFile);
        }

        static string s_databaseDirectory;

        /// <summary>The folder holding the built database files (see the top of this file).</summary>
        public static string DatabaseDirectory
        {
            get
            {
                if (s_databaseDirectory == null)
                    s_databaseDirectory = findDatabaseDirectory();
                return s_databaseDirectory;
            }
            set { s_databaseDirectory = value; }
        }

        static string findDatabaseDirectory()
        {
            string fromEnvironment = Environment.GetEnvironmentVariable("HOST_DB_DIR");
            if (!string.IsNullOrEmpty(fromEnvironment))
                return fromEnvironment;
            Assembly self = typeof(DataSources).Assembly;
            foreach (string start in new[] { Path.GetDirectoryName(self.Location), Environment.CurrentDirectory })
            {
                for (DirectoryInfo dir = new DirectoryInfo(start); dir != null; dir = dir.Parent)
                {
                    string candidate = Path.Combine(dir.FullName, "data", "db");
                    if (Directory.Exists(candidate))
                        return candidate;
                }
            }
            foreach (AssemblyMetadataAttribute meta in self.GetCustomAttributes(typeof(AssemblyMetadataAttribute), false))
                if (meta.Key == "DataDbDirectory")
                    return meta.Value;
            throw new DirectoryNotFoundException("data/db not found: build stubs/HostTypeLibs or set HOST_DB_DIR");
        }
    }
}
