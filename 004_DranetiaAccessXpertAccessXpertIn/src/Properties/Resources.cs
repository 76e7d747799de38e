namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties
{
    // The strings the code reads that the generated part lacks.
    internal partial class Resources
    {
        internal static string strHiherVersionInstalled
        {
            get
            {
                return ResourceManager.GetString("strHiherVersionInstalled", resourceCulture);
            }
        }

        internal static string strInstallCancelConfirm
        {
            get
            {
                return ResourceManager.GetString("strInstallCancelConfirm", resourceCulture);
            }
        }

        internal static string strInstallExitConfirm
        {
            get
            {
                return ResourceManager.GetString("strInstallExitConfirm", resourceCulture);
            }
        }

        internal static string strInstallWizardWelcome
        {
            get
            {
                return ResourceManager.GetString("strInstallWizardWelcome", resourceCulture);
            }
        }

        internal static string strInstallWizardWelcome4
        {
            get
            {
                return ResourceManager.GetString("strInstallWizardWelcome4", resourceCulture);
            }
        }

        internal static string strUnInstWizardWelcome
        {
            get
            {
                return ResourceManager.GetString("strUnInstWizardWelcome", resourceCulture);
            }
        }

        internal static string strUnInstWizardWelcome4
        {
            get
            {
                return ResourceManager.GetString("strUnInstWizardWelcome4", resourceCulture);
            }
        }
    }
}
