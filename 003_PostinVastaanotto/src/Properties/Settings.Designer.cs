namespace PostinVastaanotto.Properties {

    // The program's user settings; Settings.settings holds the same names and defaults.
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get { return defaultInstance; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(".")]
        public string FileFolder {
            get { return ((string)(this["FileFolder"])); }
            set { this["FileFolder"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Hei #RECEIVER#, postiin on saapunut sinulle lähetys #CODE# lähettäjältä #SENDER#. Nouda se postihuoneesta.")]
        public string EmailText {
            get { return ((string)(this["EmailText"])); }
            set { this["EmailText"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Lähetys #CODE# odottaa noutoa")]
        public string EmailTopic {
            get { return ((string)(this["EmailTopic"])); }
            set { this["EmailTopic"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Kylmäkuljetus #CODE# odottaa noutoa")]
        public string EmailCold {
            get { return ((string)(this["EmailCold"])); }
            set { this["EmailCold"] = value; }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string Warningdate {
            get { return ((string)(this["Warningdate"])); }
            set { this["Warningdate"] = value; }
        }
    }
}
