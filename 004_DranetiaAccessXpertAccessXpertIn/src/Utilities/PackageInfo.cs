/*
 * Maps one WixPackageProperties element: Package, DisplayName and Description attributes fill the
 * same-named properties, with Package going to Id.
 */
using System.Xml.Serialization;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities
{
    public class PackageInfo
    {
        [XmlAttribute("Package")]
        public string Id { get; set; }

        [XmlAttribute("DisplayName")]
        public string DisplayName { get; set; }

        [XmlAttribute("Description")]
        public string Description { get; set; }
    }
}
