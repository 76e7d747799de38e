namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums
{
    /// <summary>
    /// What the user chose to do with the bundle.
    /// </summary>
    public enum InstallationMode
    {
        Undefined,
        Install,
        Uninstall,
        Repair,
        Cancel
    }
}
