namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums
{
    /// <summary>
    /// Where the bundle stands: detecting, found installed or not, being applied, or applied.
    /// </summary>
    public enum BurnInstallationState
    {
        Initializing,
        Present,
        NotPresent,
        Applying,
        Applied
    }
}
