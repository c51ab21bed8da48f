/*
 * Runs a configured SQL query and writes its result to an XML file, and also offers static helpers
 * that set up the ODBC source and the config file. CreateXmlFile sets the query ID.
 * GetConfigurationInfo then reads the SQL text, the XML collection and element names and the
 * column mappings from ConfigTool.xml in the startup folder. GetDataFromDataFile fills a DataTable
 * through the file-DSN connection. Each row becomes one element, and each of its columns is
 * written as an attribute or a child element according to the mappings. Progress goes out through
 * the two events: one call sets the total step count, then one step follows per stage and per row.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Data.Odbc;
using System.Data;
using System.Xml;
using System.Xml.XPath;
using System.IO;
using Microsoft.Win32;

namespace SELBENOR.TordeDorTool
{
    public class ClsTordeDorService
    {

        /// <summary>
        /// Built from a file DSN path; opened for each query and closed after filling.
        /// </summary>
        private OdbcConnection odbcConnection;
        /// <summary>
        /// Null until a query succeeds; a failed query leaves the previous table in place.
        /// </summary>
        private DataTable dataTable;
        /// <summary>
        /// Cleared at the start of CreateXmlFile, set from an exception during the query, and
        /// written into the output as an Error element.
        /// </summary>
        private string errorMessage;

        /// <summary>
        /// Matched against the ID attribute of a Configuration element in ConfigTool.xml.
        /// </summary>
        private int IdToSelectQuery;
        private string xmlCollectionName;
        private string xmlElementName;
        private string sqlStatement;
        private string startupPath;

        /// <summary>
        /// Mappings from the ResultSet section; the shown code only adds to it, so on a repeat call
        /// the first match for a column name comes from the earliest loaded configuration.
        /// </summary>
        private ClsResultSetCollection resultSetCollection;

        /// <summary>
        /// Raised once per completed stage or row. IncreaseStep is raised first with the total, so
        /// a listener can size its progress display before stepping it.
        /// </summary>
        public delegate void PerformStep();
        public event PerformStep OnPerformStep;

        public delegate void IncreaseStep(int nSteps);
        public event IncreaseStep OnIncreaseStep;

        //=======================================================================================
        public ClsTordeDorService(string startupPathApplication, string omnisDSNFilePath)
        {
            // FILEDSN makes the driver take its settings and data file path from a DSN file such
            // as the one IsOmnisConnectionCreated writes.
            odbcConnection = new OdbcConnection(string.Format("FILEDSN={0}", omnisDSNFilePath));
            dataTable = null;

            IdToSelectQuery = 0;
            xmlCollectionName = string.Empty;
            xmlElementName = string.Empty;
            sqlStatement = string.Empty;
            startupPath = startupPathApplication;

            resultSetCollection = new ClsResultSetCollection();

            errorMessage = string.Empty;
        }
        //========================================================================================
        private void OpenOdbcConnection()
        {
            // Closing first lets a connection left open after an earlier failure be reused, since
            // Open throws on a connection that is already open.
            CloseOdbcConnection();
            odbcConnection.Open();
        }
        //==========================================================================================
        private void CloseOdbcConnection()
        {
            if (odbcConnection.State != ConnectionState.Closed)
                odbcConnection.Close();
        }
        //===========================================================================================
        private void GetDataFromDataFile()
        {
            try
            {
                OpenOdbcConnection();            
                OdbcDataAdapter adapter = new OdbcDataAdapter(sqlStatement, odbcConnection);
                // Filled into a local table and assigned only after Fill succeeds, so a failure
                // leaves dataTable as it was.
                DataTable filledTable = new DataTable();
                adapter.Fill(filledTable);
                dataTable = filledTable;
                CloseOdbcConnection();
            }
            catch (Exception ex)
            {
                // Not rethrown; the connection may stay open here, and the next OpenOdbcConnection
                // call closes it first.
                errorMessage = ex.Message + Environment.NewLine + ex.Source;
            }
        }
        //============================================================================================
        private void GetConfigurationInfo()
        {
            // The XPath picks the Configuration whose ID attribute equals IdToSelectQuery; for
            // example, query 3 selects Configuration[@ID=3].
            XPathDocument xmlConfigTool = new XPathDocument(startupPath + "\\ConfigTool.xml");
            XPathNavigator xmlNavigator = xmlConfigTool.CreateNavigator();
            string xPathExpression = string.Format("/ExactSELBENOR/Configurations/Configuration[@ID={0}]", IdToSelectQuery);
            XPathNavigator node = xmlNavigator.SelectSingleNode(xPathExpression);

            // Walks the direct children of the Configuration element, and the default case skips
            // names it does not know.
            if (node.HasChildren)
            {
                node.MoveToFirstChild(); 
                do
                {
                    switch (node.Name)
                    {
                        case "SqlStatement":
                            sqlStatement = node.Value;
                            break;
                        case "XmlCollectionName":
                            xmlCollectionName = node.Value;
                            break;
                        case "XmlElementName":
                            xmlElementName = node.Value;
                            break;
                        case "ResultSet":
                            {
                                // Each child of ResultSet becomes one mapping. Its element name is
                                // the column name, and it carries Caption, Type and IsAttribute
                                // attributes. An IsAttribute of "1" writes the column as an XML
                                // attribute; any other value, or a missing one read as an empty
                                // string, writes it as a child element.
                                if (node.HasChildren)
                                {
                                    node.MoveToFirstChild();
                                    do
                                    {
                                        resultSetCollection.Add(new ClsResultSet(node.Name,
                                                                                    node.GetAttribute("Caption", ""),
                                                                                    node.GetAttribute("Type", ""),
                                                                                    (node.GetAttribute("IsAttribute", "") == "1" ? true : false)));
                                    }
                                    while (node.MoveToNext());
                                    // Returns to the ResultSet element so the outer MoveToNext
                                    // continues with that element's siblings.
                                    node.MoveToParent();
                                }
                                
                                break;
                            }
                        default:
                            break;
                    }
                }
                while (node.MoveToNext());               
            }

            node = null;
            xmlNavigator = null;
            xmlConfigTool = null;

        }
        //============================================================================================
        public void CreateXmlFile(int query, string locationXmlFile)
        {
            // Order matters: the configuration supplies sqlStatement and the XML names that the
            // query and the writer below use.
            IdToSelectQuery = query;
            errorMessage = string.Empty;
            GetConfigurationInfo();
            GetDataFromDataFile();
            // No file is written when no table has been loaded. After a failed query a table from
            // an earlier call can remain here, and its rows are then written together with the
            // Error element.
            if (dataTable == null)
                return;
            // Total steps are one for the document start, one for the opening elements and one per
            // row; for example, 10 rows give 12.
            IncreaseSomeSteps(2 + dataTable.Rows.Count);

            XmlTextWriter writer = new XmlTextWriter(locationXmlFile, Encoding.UTF8);
            writer.Formatting = Formatting.Indented;

            writer.WriteStartDocument();
            PerformOneStep();

                writer.WriteStartElement("ExactSELBENOR");
                // Declares the xsi prefix on the root element as a plain attribute.
                writer.WriteAttributeString("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance");
                writer.WriteStartElement(xmlCollectionName);
                PerformOneStep();
                ClsResultSet resultSetTemp;

                    foreach (DataRow dataRow in dataTable.Rows)
                    {
                        writer.WriteStartElement(xmlElementName);

                        foreach (DataColumn dataColumn in dataRow.Table.Columns)
                        {
                            // A mapped column uses the configured caption and the mapping's value
                            // conversion. A database null becomes an empty string and is never
                            // passed to the conversion.
                            resultSetTemp = resultSetCollection.FindByColumnName(dataColumn.ColumnName);

                            if (resultSetTemp != null)
                            {
                                if (resultSetTemp.ColumnIsAttribute)
                                    writer.WriteAttributeString(resultSetTemp.ColumnCaption,
                                                                dataRow.IsNull(dataColumn.ColumnName) == true ? string.Empty : resultSetTemp.ConvertToXmlValue(dataRow[dataColumn.ColumnName]));
                                else
                                    writer.WriteElementString(resultSetTemp.ColumnCaption,
                                                                dataRow.IsNull(dataColumn.ColumnName) == true ? string.Empty : resultSetTemp.ConvertToXmlValue(dataRow[dataColumn.ColumnName]));
                            }
                            else
                            {
                                // An unmapped column is written as a child element named after the
                                // column, using the value's ToString, which gives an empty string
                                // for DBNull.
                                writer.WriteElementString(dataColumn.ColumnName, dataRow[dataColumn.ColumnName].ToString());
                            }

                        }

                        // Closes the per-row element and counts one step for the row.
                        writer.WriteEndElement();
                        PerformOneStep();
                    }
                // Closes the collection element, so the Error element becomes its sibling inside
                // the root.
                writer.WriteEndElement();

                if (!string.IsNullOrEmpty(errorMessage)) {
                    writer.WriteStartElement("Error");
                    writer.WriteElementString("Message", errorMessage);
                    writer.WriteEndElement();
                }

            writer.WriteEndElement();

            writer.WriteEndDocument();
            // Flush then Close writes the buffered output to the file and releases it.
            writer.Flush();
            writer.Close();
        }
        //============================================================================================
        private void PerformOneStep()
        {
            // Listeners are optional; with none attached, progress calls do nothing.
            if (OnPerformStep != null)
                OnPerformStep();
        }
        //============================================================================================
        private void IncreaseSomeSteps(int nSteps)
        {
            if (OnIncreaseStep != null)
                OnIncreaseStep(nSteps);
        }
        //============================================================================================
        public static bool IsOmnisOdbcDriverInstalled()
        {
            bool returnValue = false;
            string registrykeyOmnisDriver = @"SOFTWARE\ODBC\ODBCINST.INI\Omnis ODBC Driver";
            // The driver counts as installed when its entry exists in the machine-wide ODBC driver
            // list; the key's values are not examined.
            RegistryKey omnisDriver = Registry.LocalMachine.OpenSubKey(registrykeyOmnisDriver);

            if (omnisDriver != null)
            {
                returnValue = true;
                omnisDriver.Close();
            }
            
            return returnValue;
        }
        //============================================================================================
        public static bool IsOmnisConnectionCreated(string connectionFilePath, string datafilePath, string username, string password)
        {
            bool returnValue = false;   

            try {
                StreamWriter writer;
                // Overwrites any existing file, since append is false, with an INI-style ASCII DSN
                // whose keys the driver reads on connect.
                writer = new StreamWriter(connectionFilePath, false, Encoding.ASCII);
                writer.WriteLine("[ODBC]");
                writer.WriteLine("DRIVER=OMNIS ODBC Driver");
                writer.WriteLine(string.Format("Password={0}", password));
                writer.WriteLine(string.Format("Username={0}", username));
                writer.Write(string.Format("DataFilePath={0}", datafilePath));
                writer.Flush();
                writer.Close();
                writer.Dispose();
                // Reached only after every write succeeds; any exception is swallowed and reported
                // as false.
                returnValue = true;
            }
            catch (Exception){
                
            }

            return returnValue;
        }
        //============================================================================================
        public static DataTable AvailableTopics(string startupPath)
        {
            // Makes sure the file exists, writing the default content if it is missing, before it
            // is parsed.
            CheckConfigFile(startupPath);

            XPathDocument xmlConfigTool = new XPathDocument(startupPath + "\\ConfigTool.xml");
            XPathNavigator xmlNavigator = xmlConfigTool.CreateNavigator();
            string xPathExpression = "/ExactSELBENOR/Configurations/Configuration";
            // SelectSingleNode returns the first Configuration, and the loop then moves through
            // each following sibling, so each one needs a numeric ID attribute or int.Parse
            // throws.
            XPathNavigator node = xmlNavigator.SelectSingleNode(xPathExpression);

            // The ID column holds the value CreateXmlFile takes as its query argument, and Name
            // holds the label for display.
            DataTable table = new DataTable();
            table.Columns.Add("ID", typeof(int));
            table.Columns.Add("Name", typeof(string));

            do
            {
                DataRow newRow = table.NewRow();
                newRow["ID"] = int.Parse(node.GetAttribute("ID", ""));
                newRow["Name"] = node.GetAttribute("Name", "");
                table.Rows.Add(newRow);
            }
            while (node.MoveToNext());           

            xmlConfigTool = null;
            xmlNavigator = null;
            return table;
        }
        //============================================================================================
        public static void CheckConfigFile(string startupPath)
        {
            string pathXmlTool = startupPath + "\\ConfigTool.xml";

            // Only a missing file is created; an existing one is left as it is, including any
            // edits.
            if (!File.Exists(pathXmlTool))
            {
                StreamWriter writer = new StreamWriter(pathXmlTool);
                // Writes the text held in RscTools.ConfigTool.
                writer.Write(RscTools.ConfigTool);
                writer.Flush();
                writer.Close();
                writer.Dispose();
            }
        }
        //============================================================================================
        private static void CreateOmnisOdbcConnectionIfNotExists(string pathDatafile)
        {
            string registryKey = @"SOFTWARE\ODBC\ODBC.INI";            
            // Opens ODBC.INI under HKLM for writing. Without write rights this throws; when the
            // key is absent, nothing is done.
            RegistryKey key = Registry.LocalMachine.OpenSubKey(registryKey, true);

            if (key != null)
            {        
                //Creation Directory.
                key.CreateSubKey("ExactSELBENOR");

                //Creation Directory Value.
                key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\ODBC\ODBC.INI\ExactSELBENOR", true);
                // Sets the values of the DSN entry; the data file path is also used as its
                // description.
                key.SetValue("DataFilePath", pathDatafile);
                key.SetValue("Description", pathDatafile);
                key.SetValue("Driver", @"C:\WINDOWS\system32\omodbc32.dll");
                key.SetValue("Password", "~");
                key.SetValue("Username", string.Empty);

                //Creation Source Name Directory Value.
                key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\ODBC\ODBC.INI\ODBC Data Sources", true);
                // Lists the DSN name under ODBC Data Sources so ODBC tools can show it.
                key.SetValue("ExactSELBENOR", "OMNIS");
                key.Close();
            }
        }
        //============================================================================================
    }
}
