/*
 * Exposes six user-scoped boolean settings, one per view, through the shared Default instance.
 * Each property reads and writes the settings store under a key equal to its own name, and every
 * default is True, so all views count as necessary until a user saves other values.
 */
namespace AstNecessaryViewsConfig.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// Synchronized wraps the one instance so that every caller of Default shares it and access
        /// from several threads is serialized.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }

        /// <summary>
        /// DefaultSettingValue is text converted to bool, so True here becomes true when no saved
        /// user value exists.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool FrontView {
            get {
                // The key string must equal the setting's name exactly; the cast to bool relies on
                // the property type declared for that setting.
                return ((bool)(this["FrontView"]));
            }
            set {
                this["FrontView"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool TopView {
            get {
                return ((bool)(this["TopView"]));
            }
            set {
                this["TopView"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BottomView {
            get {
                return ((bool)(this["BottomView"]));
            }
            set {
                this["BottomView"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool LeftView {
            get {
                return ((bool)(this["LeftView"]));
            }
            set {
                this["LeftView"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool RightView {
            get {
                return ((bool)(this["RightView"]));
            }
            set {
                this["RightView"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BackView {
            get {
                return ((bool)(this["BackView"]));
            }
            set {
                // Like the other five, a set only changes the value in memory; it reaches the
                // user's store when Save is called.
                this["BackView"] = value;
            }
        }
    }
}
