using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI
{
    /// <summary>
    /// Application Model.
    /// </summary>
    public class Model
    {
        public Model(BootstrapperApplication bootstrapper)
        {
            this.Bootstrapper = bootstrapper;
            // False sends an installed, interactive run to the maintenance screen; true makes
            // DetectComplete plan an uninstall right away.
            this._upgrade = false;
        }

        /// <summary>
        /// Gets the application bootstrapper application.
        /// </summary>
        public Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.BootstrapperApplication Bootstrapper
        {
            get; private set;
        }

        /// <summary>
        /// Gets the application command line information.
        /// </summary>
        public Command Command
        {
            get { return this.Bootstrapper.Command; }
        }

        /// <summary>
        /// Gets the Engine.
        /// </summary>
        public Engine Engine
        {
            get { return this.Bootstrapper.Engine; }
        }

        /// <summary>
        /// Gets or sets the final result of the execution.
        /// </summary>
        public int FinalResult { get; set; }

        private BundleInfo _bundleInfo;

        /// <summary>
        /// Gets the bundle information.
        /// </summary>
        public BundleInfo BundleInfo
        {
            get
            {
                if (null == this._bundleInfo)
                {
                    // Loaded the first time it is asked for and cached afterwards; no lock is
                    // taken, so two threads may both load it.
                    this._bundleInfo = BundleInfoLoader.Load();
                }

                return this._bundleInfo;
            }
        }

        /// <summary>
        /// Gets or sets the action that was planned.
        /// </summary>
        public LaunchAction PlannedAction { get; set; }

        /// <summary>
        /// This field is static, so every Model in the process shares one error flag.
        /// </summary>
        private static bool _errorHandled;

        /// <summary>
        /// Gets and sets the error handled flag.
        /// </summary>
        public bool ErrorHandled
        {
            get
            {
                return _errorHandled;
            }
            set
            {
                _errorHandled = value;
            }
        }

        private bool _upgrade;

        /// <summary>
        /// pass true if you want to do the upgrade otherwise false
        /// </summary>
        public bool Upgrade
        {
            get
            { return _upgrade; }
            set
            { _upgrade = value; }
        }
    }
}
