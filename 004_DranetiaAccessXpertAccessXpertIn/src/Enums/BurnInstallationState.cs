namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Enums
{
    /// <summary>
    /// Where the bundle stands: detecting, found installed or not, or being applied.
    /// </summary>
    public enum BurnInstallationState
    {
        Initializing,
        Present,
        NotPresent,
        Applying
    }
}
