using Microsoft.Tools.WindowsInstallerXml.Bootstrapper;

// The Burn engine loads the bootstrapper application that this attribute names.
[assembly: BootstrapperApplication(typeof(Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.BootstrapperApplication))]
