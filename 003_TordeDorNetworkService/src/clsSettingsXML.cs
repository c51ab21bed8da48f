/*
 * Keeps one setting, the network path, in PAService.xml beside the entry executable. Each read or
 * save reloads the file from disk, with no caching. A missing file is first created holding an
 * empty NetworkPath element, so a fresh install yields an empty path rather than an error.
 */
using System.Reflection;
using System.Xml;
using System.IO;

namespace TordeDorNetworkService
{
    public class clsSettingsXML
    {
        #region Global Variables

        public static string gPathTordeDorNetwork;

        #endregion
        private static string GetSettingsLocation()
        {
            // The entry assembly is used, not this class's own, so the file sits next to whichever
            // executable started the process.
            Assembly _assembly = Assembly.GetEntryAssembly();
            string _directory = Path.GetDirectoryName(_assembly.Location);
            DirectoryInfo _dirInfo = new DirectoryInfo(_directory);
            _directory = _dirInfo.FullName;
            _directory = _directory + @"\PAService.xml";

            return _directory;
        }

        private static XmlDocument GetSettingsXmlDocument()
        {
            XmlDocument _xmlDocument = null;

            string _fileName = GetSettingsLocation();
            if (File.Exists(_fileName))
            {
                _xmlDocument = new XmlDocument();
                _xmlDocument.Load(_fileName);
            }
            else
            {
                // Saving this default means a later SaveSettings finds the node to fill in.
                _xmlDocument = new XmlDocument();
                _xmlDocument.InnerXml = "<?xml version='1.0' encoding='UTF-8' ?>" +
                    "<PAService>" +
                        "<NetworkPath></NetworkPath>" +
                    "</PAService>";
                _xmlDocument.Save(_fileName);
            }

            return _xmlDocument;
        }

        public void GetSettings(ref string pNetworkPath)
        {
            string xPathExpression = "//PAService/NetworkPath";
            XmlDocument xmlDocument = GetSettingsXmlDocument();
            if (xmlDocument != null)
            {
                XmlNode _networkPathNode = xmlDocument.SelectSingleNode(xPathExpression);
                // An empty element yields an empty string, not null.
                pNetworkPath = _networkPathNode.InnerText;
            }
        }

        public void SaveSettings(string pNetworkPath)
        {
            XmlDocument xmlDocument = GetSettingsXmlDocument();
            if (xmlDocument != null)
            {
                XmlNode _networkPathNode = xmlDocument.SelectSingleNode(@"//PAService/NetworkPath");
                _networkPathNode.InnerText = pNetworkPath;
                // Only NetworkPath's text changes; anything else in the loaded file is written
                // back as it was.
                xmlDocument.Save(GetSettingsLocation());
            }
        }
    }
}
