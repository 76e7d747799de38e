namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal partial class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if ((resourceMan == null))
                {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties.Resources", typeof(global::Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Properties.Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture
        {
            get
            {
                return resourceCulture;
            }
            set
            {
                resourceCulture = value;
            }
        }

        internal static string strActionCanceled
        {
            get
            {
                return ResourceManager.GetString("strActionCanceled", resourceCulture);
            }
        }

        internal static string strCanceling
        {
            get
            {
                return ResourceManager.GetString("strCanceling", resourceCulture);
            }
        }

        internal static string strInstallationStateUnknown
        {
            get
            {
                return ResourceManager.GetString("strInstallationStateUnknown", resourceCulture);
            }
        }

        internal static string strInstallComplete
        {
            get
            {
                return ResourceManager.GetString("strInstallComplete", resourceCulture);
            }
        }

        internal static string strInstalling
        {
            get
            {
                return ResourceManager.GetString("strInstalling", resourceCulture);
            }
        }

        internal static string strInstallLicenseTerms
        {
            get
            {
                return ResourceManager.GetString("strInstallLicenseTerms", resourceCulture);
            }
        }

        internal static string strInstallThankyou
        {
            get
            {
                return ResourceManager.GetString("strInstallThankyou", resourceCulture);
            }
        }

        internal static string strMessageInitialize
        {
            get
            {
                return ResourceManager.GetString("strMessageInitialize", resourceCulture);
            }
        }

        internal static string strPleaseWaitWhileCanceling
        {
            get
            {
                return ResourceManager.GetString("strPleaseWaitWhileCanceling", resourceCulture);
            }
        }

        internal static string strPleaseWaitWhileInstalling
        {
            get
            {
                return ResourceManager.GetString("strPleaseWaitWhileInstalling", resourceCulture);
            }
        }

        internal static string strPleaseWaitWhileRepairing
        {
            get
            {
                return ResourceManager.GetString("strPleaseWaitWhileRepairing", resourceCulture);
            }
        }

        internal static string strPleaseWaitWhileUninstalling
        {
            get
            {
                return ResourceManager.GetString("strPleaseWaitWhileUninstalling", resourceCulture);
            }
        }

        internal static string strRepairComplete
        {
            get
            {
                return ResourceManager.GetString("strRepairComplete", resourceCulture);
            }
        }

        internal static string strRepairing
        {
            get
            {
                return ResourceManager.GetString("strRepairing", resourceCulture);
            }
        }

        internal static string strRepairThankyou
        {
            get
            {
                return ResourceManager.GetString("strRepairThankyou", resourceCulture);
            }
        }

        internal static string strUninstallComplete
        {
            get
            {
                return ResourceManager.GetString("strUninstallComplete", resourceCulture);
            }
        }

        internal static string strUninstalling
        {
            get
            {
                return ResourceManager.GetString("strUninstalling", resourceCulture);
            }
        }

        internal static string strUninstallThankyou
        {
            get
            {
                return ResourceManager.GetString("strUninstallThankyou", resourceCulture);
            }
        }

        internal static string WindowTitle
        {
            get
            {
                return ResourceManager.GetString("WindowTitle", resourceCulture);
            }
        }
    }
}
