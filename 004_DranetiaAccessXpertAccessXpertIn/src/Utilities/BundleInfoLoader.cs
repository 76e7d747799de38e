/*
 * Finds BootstrapperApplicationData.xml in the folder holding the executing assembly and
 * deserializes it into a BundleInfo in one static call.
 */
using System.IO;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace Dranetia.AccessXpert.AccessXpertInstaller.BootstrapperUI.Utilities
{
    public class BundleInfoLoader
    {
        public static BundleInfo Load()
        {
            const string bundleInfoFileName = "BootstrapperApplicationData.xml";
            var currentPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            var filePath = Path.Combine(currentPath, bundleInfoFileName);
            var bundleInfoSerializer = new XmlSerializer(typeof(BundleInfo));
            // FileMode.Open throws if the file is missing. The stream is disposed only after
            // Deserialize has returned, because the return sits inside the using block.
            using (var fs = new FileStream(filePath, FileMode.Open))
            {
                var xmlReader = XmlReader.Create(fs);
                return (BundleInfo) bundleInfoSerializer.Deserialize(xmlReader);
            }
        }
    }
}
