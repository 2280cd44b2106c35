/*
 * Holds the persisted settings for a connection manager dialog: one read-only, application-scoped
 * command string and user-scoped values for two splitter distances, the selected node path, a
 * maximized flag, and the dialog's size and location. Each property reads and writes the base
 * class indexer under a string key equal to its own name, so renaming a property means renaming
 * that key too. Callers reach the values through the shared Default instance. Setters change only
 * the in-memory values until ApplicationSettingsBase.Save is called.
 */
namespace DotNetDialogs.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0" +
        ".0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// Synchronized wraps the single instance so that concurrent access from several threads is
        /// serialized.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        /// <summary>
        /// Application-scoped, so it has only a getter; when no configured value exists it returns
        /// the default "_AstM10ConnectionManager".
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("_AstM10ConnectionManager")]
        public string ConnectionManagerCommand {
            get {
                // The indexer returns object, so the cast throws InvalidCastException if the
                // stored value is not a string.
                return ((string)(this["ConnectionManagerCommand"]));
            }
        }
        
        /// <summary>
        /// User-scoped, so it has a setter; the value is 294 until something assigns it.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("294")]
        public int ConnManagerSplitter1Dist {
            get {
                return ((int)(this["ConnManagerSplitter1Dist"]));
            }
            set {
                // The key string must match the indexer key in the getter, or a written value
                // would never be read back.
                this["ConnManagerSplitter1Dist"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("389")]
        public int ConnManagerSplitter2Dist {
            get {
                return ((int)(this["ConnManagerSplitter2Dist"]));
            }
            set {
                this["ConnManagerSplitter2Dist"] = value;
            }
        }
        
        /// <summary>
        /// Until a node path is stored, the getter returns the literal default "[-]".
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("[-]")]
        public string ConnManagerSelectedNodeFullPath {
            get {
                return ((string)(this["ConnManagerSelectedNodeFullPath"]));
            }
            set {
                this["ConnManagerSelectedNodeFullPath"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool ConnManagerDlgIsMaximized {
            get {
                return ((bool)(this["ConnManagerDlgIsMaximized"]));
            }
            set {
                this["ConnManagerDlgIsMaximized"] = value;
            }
        }
        
        /// <summary>
        /// The default "825, 625" is parsed into a Size with width 825 and height 625.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("825, 625")]
        public global::System.Drawing.Size ConnManagerDlgDimension {
            get {
                return ((global::System.Drawing.Size)(this["ConnManagerDlgDimension"]));
            }
            set {
                this["ConnManagerDlgDimension"] = value;
            }
        }
        
        /// <summary>
        /// The default "-1, -1" is parsed into a Point with X = -1 and Y = -1.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("-1, -1")]
        public global::System.Drawing.Point ConnManagerDlgLocation {
            get {
                return ((global::System.Drawing.Point)(this["ConnManagerDlgLocation"]));
            }
            set {
                this["ConnManagerDlgLocation"] = value;
            }
        }
    }
}
