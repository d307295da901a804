/*
 * Holds the user-scoped settings kept between runs. Each property reads and writes the
 * ApplicationSettingsBase indexer under its own name and casts the stored object to its type.
 * Values are persisted when Save is called on Default. A value that was never stored comes from
 * its DefaultSettingValue.
 */
namespace CompetitionStopwatch.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// One shared instance, passed through Synchronized, so access goes through a synchronized
        /// wrapper. Callers reach it through Default.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        /// <summary>
        /// Empty until a value is stored.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LastCompetition {
            get {
                return ((string)(this["LastCompetition"]));
            }
            set {
                this["LastCompetition"] = value;
            }
        }
        
        /// <summary>
        /// Starts at 2 until the user stores another value.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("2")]
        public int ClockCount {
            get {
                return ((int)(this["ClockCount"]));
            }
            set {
                this["ClockCount"] = value;
            }
        }
        
        /// <summary>
        /// Starts as true.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("True")]
        public bool BestTimeIsRelevant {
            get {
                return ((bool)(this["BestTimeIsRelevant"]));
            }
            set {
                this["BestTimeIsRelevant"] = value;
            }
        }
        
        /// <summary>
        /// Folder last chosen for certificates. The empty default makes the certificate control
        /// fall back to the Personal folder.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LastSelectedCertDir {
            get {
                return ((string)(this["LastSelectedCertDir"]));
            }
            set {
                this["LastSelectedCertDir"] = value;
            }
        }
    }
}
