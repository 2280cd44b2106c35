/*
 * Holds the program's persisted settings on one shared, synchronized instance reached through
 * Default. Each property reads or writes the base class indexer under a string key equal to its
 * own name. When nothing is stored under that key, the value in its DefaultSettingValue attribute
 * is used. User-scoped values have setters and are kept per user. The three application-scoped
 * values have only getters, so they come from the application's configuration or the attribute
 * defaults. Changed user values stay in memory until Save is called on this instance.
 */
namespace AutoConnectionConfig {
    
    
    /// <summary>
    /// The user settings (view, tree selection, window and column sizes, last import and export files)
    /// and the application settings (the ODBC connection string prefix of an import or export file, and
    /// the registry value holding the installation folder whose Kernel\Data\model.mdb is the template of
    /// a new project or export database).
    /// </summary>
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal sealed partial class AppSettings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// Created once, when the class is first used. Synchronized wraps it so that access from
        /// several threads is serialized by the base class. Every caller of Default gets this same
        /// wrapper, so a value set in one place is seen everywhere.
        /// </summary>
        private static AppSettings defaultInstance = ((AppSettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new AppSettings())));
        
        public static AppSettings Default {
            get {
                return defaultInstance;
            }
        }
        
        /// <summary>
        /// The indexer key must match the property name exactly. A misspelled key is not caught by
        /// the compiler and fails only at run time, when the property is read or written. The cast
        /// unboxes the stored value, which is true unless false has been set.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool CurrentView {
            get {
                return ((bool)(this["CurrentView"]));
            }
            set {
                this["CurrentView"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SelectedNodeFullPath {
            get {
                return ((string)(this["SelectedNodeFullPath"]));
            }
            set {
                this["SelectedNodeFullPath"] = value;
            }
        }
        
        /// <summary>
        /// The attribute text "260" is converted to the int 260 while no other value has been set.
        /// After that, the set or saved value is returned instead.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("260")]
        public int SplitterDistance {
            get {
                return ((int)(this["SplitterDistance"]));
            }
            set {
                this["SplitterDistance"] = value;
            }
        }
        
        /// <summary>
        /// Column widths come in two sets stored under separate keys: these four plain ones and the
        /// _JDS ones below. Setting a width in one set never changes the other, so each set keeps
        /// its own values.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("130")]
        public int InputSetColumnWidth {
            get {
                return ((int)(this["InputSetColumnWidth"]));
            }
            set {
                this["InputSetColumnWidth"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("130")]
        public int InputCondsColumnWidth {
            get {
                return ((int)(this["InputCondsColumnWidth"]));
            }
            set {
                this["InputCondsColumnWidth"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("170")]
        public int RuleColumnWidth {
            get {
                return ((int)(this["RuleColumnWidth"]));
            }
            set {
                this["RuleColumnWidth"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("130")]
        public int ObjectOrderColumnWidth {
            get {
                return ((int)(this["ObjectOrderColumnWidth"]));
            }
            set {
                this["ObjectOrderColumnWidth"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("100")]
        public int DefaultSettingsColumnWidth {
            get {
                return ((int)(this["DefaultSettingsColumnWidth"]));
            }
            set {
                this["DefaultSettingsColumnWidth"] = value;
            }
        }
        
        /// <summary>
        /// The _JDS set starts with the same defaults as the plain set (130, 130, 170). It is
        /// stored apart and adds its own comment column at 170.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("130")]
        public int InputSetColumnWidth_JDS {
            get {
                return ((int)(this["InputSetColumnWidth_JDS"]));
            }
            set {
                this["InputSetColumnWidth_JDS"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("130")]
        public int InputCondsColumnWidth_JDS {
            get {
                return ((int)(this["InputCondsColumnWidth_JDS"]));
            }
            set {
                this["InputCondsColumnWidth_JDS"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("170")]
        public int RuleColumnWidth_JDS {
            get {
                return ((int)(this["RuleColumnWidth_JDS"]));
            }
            set {
                this["RuleColumnWidth_JDS"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("170")]
        public int DefaultCommentColumnWidth_JDS {
            get {
                return ((int)(this["DefaultCommentColumnWidth_JDS"]));
            }
            set {
                this["DefaultCommentColumnWidth_JDS"] = value;
            }
        }
        
        /// <summary>
        /// Defaults to False. This value, dlgSize and dlgLocation are three independent keys, so
        /// any one of them can be saved without the others changing.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool dlgIsMaximized {
            get {
                return ((bool)(this["dlgIsMaximized"]));
            }
            set {
                this["dlgIsMaximized"] = value;
            }
        }
        
        /// <summary>
        /// The text "900, 620" is parsed by the Size type converter into Width 900 and Height 620.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("900, 620")]
        public global::System.Drawing.Size dlgSize {
            get {
                return ((global::System.Drawing.Size)(this["dlgSize"]));
            }
            set {
                this["dlgSize"] = value;
            }
        }
        
        /// <summary>
        /// The text "-1, -1" parses to Point(-1, -1). Until a location is set and saved, readers
        /// get these coordinates rather than a position taken from a window.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("-1, -1")]
        public global::System.Drawing.Point dlgLocation {
            get {
                return ((global::System.Drawing.Point)(this["dlgLocation"]));
            }
            set {
                this["dlgLocation"] = value;
            }
        }
        
        /// <summary>
        /// Both file paths start as the empty default and keep it until a value is set and saved.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string ImportPath {
            get {
                return ((string)(this["ImportPath"]));
            }
            set {
                this["ImportPath"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string ExportPath {
            get {
                return ((string)(this["ExportPath"]));
            }
            set {
                this["ExportPath"] = value;
            }
        }
        
        /// <summary>
        /// Application-scoped with no setter, so code can neither change nor save it. The default
        /// ends at "Database=", so this prefix followed by a file path forms a full ODBC connection
        /// string. For example, "Driver=SQLite3;Database=" + @"C:\data\a.db" gives a complete
        /// string.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Driver=SQLite3;Database=")]
        public string ConnectionTemplate {
            get {
                return ((string)(this["ConnectionTemplate"]));
            }
        }
        
        /// <summary>
        /// Attribute arguments must be compile-time constants, so InstallationKey has to be a const
        /// string for this concatenation to compile. The result is a full key path that begins with
        /// the HKEY_LOCAL_MACHINE hive name and ends in \Environment.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"HKEY_LOCAL_MACHINE\" + global::DotNetRoots.AstRegistry.InstallationKey + @"\Environment")]
        public string ASInstallRegKeyName {
            get {
                return ((string)(this["ASInstallRegKeyName"]));
            }
        }
        
        /// <summary>
        /// A bare value name with no path. On its own it identifies nothing and is paired with the
        /// key path in ASInstallRegKeyName.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("InstallPath")]
        public string ASInstallRegValueName {
            get {
                return ((string)(this["ASInstallRegValueName"]));
            }
        }
    }
}
