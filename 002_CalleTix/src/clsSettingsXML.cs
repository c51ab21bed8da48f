using System;
using System.Linq;
using System.IO;
using System.Xml;


namespace CalleTix
{
    public class clsSettingsXML
    {
        public static string gMailFrom;
        public static string gServerName;
        public static int gServerPort;
        public static string gUser;
        public static string gPassword;
        public static bool gServerSecure;
        public static string gSettingsLocation;

        /// <summary>
        /// Get the full path of the settings location.
        /// </summary>
        /// <returns>The settings XML path.</returns>
        private static string GetSettingsLocation()
        {       
                        
            // Appending a backslash before GetDirectoryName keeps the whole configured folder as
            // the directory, so a value without a trailing separator is not cut back to its
            // parent. Relative values resolve against the current working directory.
            return new DirectoryInfo(Path.GetDirectoryName(gSettingsLocation + @"\")).FullName + @"\PARSettings.xml";
        }

        /// <summary>
        /// Get the XmlDocument of the settings file.
        /// </summary>
        /// <returns>The XmlDocument.</returns>
        private static XmlDocument GetSettingsXmlDocument()
        {
            XmlDocument returnDocument = null;
            string settingsLocation = GetSettingsLocation();

            //get the settings document.
            if (File.Exists(settingsLocation))
            {
                // Load the file.
                returnDocument = new XmlDocument();
                // Loading with no resolver means external DTDs and entities named in the file are
                // not fetched.
                returnDocument.XmlResolver = null;
                returnDocument.Load(settingsLocation);   
            }
            else
            {
                returnDocument = new XmlDocument();
                // A missing file is created at once with every node present and empty, so the
                // later SelectSingleNode calls find their nodes on a fresh install. ServerSecure
                // starts as "0", which reads back as false.
                returnDocument.InnerXml = "<?xml version='1.0' encoding='UTF-8' ?>" +
                    "<MailSettings>" +
                    "<MailFrom></MailFrom>" +
                    "<ServerName></ServerName>" +
                    "<ServerPort></ServerPort>" +
                    "<ServerSecure>0</ServerSecure>" +
                    "<UserName></UserName>" +
                    "<Password></Password>" +
                    "</MailSettings>";
                // Saving here means even a read-only call such as GetSetting writes a file when
                // none exists; the folder must already exist and be writable.
                returnDocument.Save(settingsLocation);
            }

            return returnDocument;
        }

        /// <summary>
        /// Get a setting from the settings file.
        /// </summary>
        /// <param name="pXPath">The XPath of the setting to get.</param>
        /// <returns>The setting value.</returns>
        public static string GetSetting(string pXPath)
        {
            XmlDocument document = GetSettingsXmlDocument();

            string returnValue = string.Empty;

            if (document != null)
            {
                try
                {
                    // A path that matches nothing gives a null node, and the exception is
                    // swallowed, so the caller gets an empty string, the same as for an empty
                    // setting.
                    returnValue = document.SelectSingleNode(pXPath).InnerText;
                }
                catch (Exception)
                {
                    // SKIP
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Set a setting in the settings file.
        /// </summary>
        /// <param name="pXPath">The XPath of the setting to set.</param>
        /// <param name="pInnerText">The value of the setting to set.</param>
        public static void SetSetting(string pXPath, string pInnerText)
        {
             XmlDocument document = GetSettingsXmlDocument();

             if (document != null)
             {
                 // Unlike GetSetting, an unmatched path is not caught here and throws, and nothing
                 // is saved.
                 document.SelectSingleNode(pXPath).InnerText = pInnerText;
             }


             document.Save(GetSettingsLocation());
        }

        /// <summary>
        /// Get all the mail settings..
        /// </summary>
        /// <param name="pMailFrom">Who this comes from.</param>
        /// <param name="pServerName">The mail server.</param>
        /// <param name="pServerPort">The mail server port.</param>
        /// <param name="pUserName">The username.</param>
        /// <param name="pPassword">The password.</param>
        /// <param name="pServerSecure">Is the server secure?</param>
        public void GetSettings(ref string pMailFrom, ref string pServerName,
          ref int pServerPort, ref string pUserName, ref string pPassword,    
          ref bool pServerSecure)
        {
            string MailFromXPath = @"//MailSettings/MailFrom";
            string ServerNameXPath = @"//MailSettings/ServerName";
            string ServerPortXPath = @"//MailSettings/ServerPort";
            string ServerSecureXPath = @"//MailSettings/ServerSecure";
            string UserNameXPath = @"//MailSettings/UserName";
            string PasswordXPath = @"//MailSettings/Password";
            // Port 25 is the fallback whenever the stored text does not parse as an int, including
            // the empty text written for a new file.
            int serverPort = 25;

            XmlDocument document = GetSettingsXmlDocument();

            if (document != null)
            {
                XmlNode MailFromNode = document.SelectSingleNode(MailFromXPath);
                XmlNode ServerNameNode = document.SelectSingleNode(ServerNameXPath);
                XmlNode ServerPortNode = document.SelectSingleNode(ServerPortXPath);
                XmlNode ServerSecureNode = document.SelectSingleNode(ServerSecureXPath);
                XmlNode UserNameNode = document.SelectSingleNode(UserNameXPath); 
                XmlNode PasswordNode = document.SelectSingleNode(PasswordXPath);

                // Each node is dereferenced without a null check, so a file missing any of the six
                // elements throws here, and ref arguments set before that point keep their new
                // values.
                pMailFrom = MailFromNode.InnerText;
                pServerName = ServerNameNode.InnerText;

                if (!int.TryParse(ServerPortNode.InnerText, out serverPort))
                {
                    serverPort = 25;
                }
                pServerPort = serverPort;

                // Only the exact text "1" counts as secure; "true", " 1" or anything else reads as
                // false.
                if (ServerSecureNode.InnerText == "1")
                {
                    pServerSecure = true;                
                }
                else
                {
                    pServerSecure = false;
                }

                // User name and password are stored encrypted and decrypted on read; an empty
                // stored value is passed to DecryptText as is.
                pUserName = ClsCryptography.DecryptText(UserNameNode.InnerText);
                pPassword = ClsCryptography.DecryptText(PasswordNode.InnerText);                 
             }          
        }

         /// <summary>
        /// Save all the settings to the XML file.
        /// </summary>
        /// <param name="pMailFrom">Who the email will come from.</param>
        /// <param name="pServerName">The mail server name.</param>
        /// <param name="pServerPort">The mail server port.</param>
        /// <param name="pUserName">The user name.</param>
        /// <param name="pPassword">The password.</param>
        /// <param name="pServerSecure">Is the mail server secure?</param>
        public void SaveSettings(string pMailFrom, string pServerName,
         int pServerPort, string pUserName, string pPassword,
         bool pServerSecure)
        {
            XmlDocument document = GetSettingsXmlDocument();

            if (document != null)
            {
                // The node written is the same kind of value the matching XPath in GetSettings
                // reads, so these paths must stay in step with those.
                XmlNode settingNode = document.SelectSingleNode(@"//MailSettings/MailFrom");
                settingNode.InnerText = pMailFrom;

                settingNode = document.SelectSingleNode(@"//MailSettings/ServerName");
                settingNode.InnerText = pServerName;

                settingNode = document.SelectSingleNode(@"//MailSettings/ServerPort");
                // The port is written with the current culture's int formatting and read back with
                // int.TryParse, so a value that fails to parse falls back to 25.
                settingNode.InnerText = pServerPort.ToString();

                settingNode = document.SelectSingleNode(@"//MailSettings/ServerSecure");
                if (pServerSecure)
                {
                    settingNode.InnerText = "1";
                }
                else
                {
                    settingNode.InnerText = "0";
                }

                settingNode = document.SelectSingleNode(@"//MailSettings/UserName");
                // Values are encrypted before saving so that GetSettings can decrypt them; storing
                // plain text here would break that read.
                settingNode.InnerText = ClsCryptography.EncryptText(pUserName);

                settingNode = document.SelectSingleNode(@"//MailSettings/Password");
                settingNode.InnerText = ClsCryptography.EncryptText(pPassword);

                document.Save(GetSettingsLocation());
            }
        }

        //properties//
        public string SettingsLocation
        {
            // The location lives in a static field, so every instance and the static helpers share
            // one settings folder.
            get { return clsSettingsXML.gSettingsLocation; }
            set { clsSettingsXML.gSettingsLocation = value; }
        }
    }
}
