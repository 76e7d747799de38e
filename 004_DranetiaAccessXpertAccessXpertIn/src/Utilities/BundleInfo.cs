/*
 * Describes the bootstrapper application data XML so XmlSerializer can map it to objects. The root
 * element, in the WiX BootstrapperApplicationData namespace, holds one WixBundleProperties
 * element, read for its DisplayName, and repeated WixPackageProperties elements, each becoming a
 * PackageInfo.
 */
using System.Collections.ObjectModel;
using System.Xml.Serialization;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities
{
    public class BundleAttributes
    {
        [XmlAttribute("DisplayName")]
        public string DisplayName { get; set; }
    }

    [XmlRoot("BootstrapperApplicationData", Namespace = "http://schemas.microsoft.com/wix/2010/BootstrapperApplicationData", IsNullable = false)]
    public class BundleInfo
    {
        private readonly Collection<PackageInfo> _packages;

        public BundleInfo()
        {
            _packages = new Collection<PackageInfo>();
        }

        [XmlElement("WixBundleProperties")]
        public BundleAttributes BundleAttributes { get; set; }

        [XmlElement("WixPackageProperties")]
        public Collection<PackageInfo> Packages { get { return _packages; } }
    }
}
