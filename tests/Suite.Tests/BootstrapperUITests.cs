using System.IO;
using System.Linq;
using Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities;
using Xunit;

namespace Suite.Tests
{
    public class BootstrapperUITests
    {
        [Fact]
        public void BundleInfoLoader_ReadsTheBundleDataBesideTheAssembly()
        {
            var path = Path.Combine(Path.GetDirectoryName(typeof(BundleInfoLoader).Assembly.Location), "BootstrapperApplicationData.xml");
            File.WriteAllText(path,
                "<BootstrapperApplicationData xmlns=\"http://schemas.microsoft.com/wix/2010/BootstrapperApplicationData\">" +
                "<WixBundleProperties DisplayName=\"AccessXpert Video Integration\" />" +
                "<WixPackageProperties Package=\"NetFx48\" DisplayName=\".NET Framework\" Description=\"Runtime\" />" +
                "<WixPackageProperties Package=\"Plugin.msi\" DisplayName=\"Video plug-in\" Description=\"The plug-in\" />" +
                "</BootstrapperApplicationData>");
            try
            {
                var info = BundleInfoLoader.Load();
                Assert.Equal("AccessXpert Video Integration", info.BundleAttributes.DisplayName);
                Assert.Equal(new[] { "NetFx48", "Plugin.msi" }, info.Packages.Select(p => p.Id));
                Assert.Equal("The plug-in", info.Packages[1].Description);
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
