namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties
{
    /// <summary>The product the setup installs.</summary>
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static readonly Settings defaultInstance = (Settings)Synchronized(new Settings());

        public static Settings Default
        {
            get { return defaultInstance; }
        }

        [global::System.Configuration.ApplicationScopedSetting]
        [global::System.Configuration.DefaultSettingValue("AccessXpert Video Integration")]
        public string ProductName
        {
            get { return (string)this["ProductName"]; }
        }

        [global::System.Configuration.ApplicationScopedSetting]
        [global::System.Configuration.DefaultSettingValue("3.3.0.0")]
        public string ProductVersion
        {
            get { return (string)this["ProductVersion"]; }
        }
    }
}
