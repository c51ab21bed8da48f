/*
 * Loads reminder text templates from an XML file and republishes them as a DataTable. ReadXML
 * parses each PAReminderText element under PAReminderTexts into a struct kept in a dictionary
 * keyed 1, 2, 3 in document order. InitDataTables then builds an empty six-column table and copies
 * every stored entry into it as one row. ReadXML must run first, because FillDataTables enumerates
 * the dictionary that ReadXML creates.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;

namespace CalleTix
{
    internal class clsReminderTexts
    {
        /// <summary>
        /// Holds one template's fields as read from XML. All values stay strings, and any element
        /// missing from the XML leaves its field null.
        /// </summary>
        public struct stReminderText
        {
            private string stReminderTextNbr;
            private string stReminderTextLanguage;
            private string stReminderTextDescription;
            private string stReminderTextHeading;
            private string stReminderTextHeadingText;
            private string stReminderTextClosingText;

            public string StReminderTextNbr
            {
                get { return stReminderTextNbr; }
                set { stReminderTextNbr = value; }
            }
            public string StReminderTextLanguage
            {
                get { return stReminderTextLanguage; }
                set { stReminderTextLanguage = value; }
            }
            public string StReminderTextDescription
            {
                get { return stReminderTextDescription; }
                set { stReminderTextDescription = value; }
            }
            public string StReminderTextHeading
            {
                get { return stReminderTextHeading; }
                set { stReminderTextHeading = value; }
            }
            public string StReminderTextHeadingText
            {
                get { return stReminderTextHeadingText; }
                set { stReminderTextHeadingText = value; }
            }
            public string StReminderTextClosingText
            {
                get { return stReminderTextClosingText; }
                set { stReminderTextClosingText = value; }
            }
        }

        /// <summary>
        /// Filled by ReadXML and read by FillDataTables; it stays null until ReadXML has run.
        /// </summary>
        private Dictionary<int, stReminderText> m_dictReminderTexts;
        private DataTable dtRemindersTexts;

        /// <summary>
        /// Throws when no PAReminderTexts element exists, since SelectSingleNode then returns null
        /// and ChildNodes is read from it. Each call builds a new dictionary, so templates from an
        /// earlier file are dropped.
        /// </summary>
        public void ReadXML(string strXMLFilename)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.Load(strXMLFilename);

            XmlNode remindertexts = xmlDoc.SelectSingleNode("//PAReminderTexts");


            m_dictReminderTexts = new Dictionary<int, stReminderText>();
            m_dictReminderTexts.Clear();

            foreach (XmlNode x in remindertexts.ChildNodes)
            {
                // Other children, such as comments, text nodes or differently named elements, are
                // skipped. Inside a PAReminderText, child elements with unlisted names fall
                // through the switch, and a repeated element keeps its last value.
                if (x.Name == "PAReminderText")
                {
                    stReminderText stReminderTextAttributes = new stReminderText();

                    // Get all the PAReminderText childs
                    foreach (XmlNode w in x.ChildNodes)
                    {
                        switch (w.Name)
                        {
                            case "ReminderNbr":
                                stReminderTextAttributes.StReminderTextNbr = w.InnerText;
                                break;
                            case "Language":
                                stReminderTextAttributes.StReminderTextLanguage = w.InnerText;
                                break;
                            case "Description":
                                // Every ¿ in the four text fields becomes Environment.NewLine, so
                                // a value kept on one line in the XML gains line breaks: "Dear
                                // client¿Regards" comes out as two lines.
                                stReminderTextAttributes.StReminderTextDescription = w.InnerText.Replace("¿", Environment.NewLine);
                                break;
                            case "Heading":
                                stReminderTextAttributes.StReminderTextHeading = w.InnerText.Replace("¿", Environment.NewLine);
                                break;
                            case "HeadingText":
                                stReminderTextAttributes.StReminderTextHeadingText = w.InnerText.Replace("¿", Environment.NewLine);
                                break;
                            case "ClosingText":
                                stReminderTextAttributes.StReminderTextClosingText= w.InnerText.Replace("¿", Environment.NewLine);
                                break;
                        }
                    }
                    //after all child nodes, Store the reminder text into the dictionary with no. of items as key
                    m_dictReminderTexts.Add(m_dictReminderTexts.Count + 1, stReminderTextAttributes);
                }
            }
        }

        /// <summary>
        /// Creates a fresh table on each call and fills it, so calling it twice replaces the table
        /// rather than appending to it. ReadXML must have run first.
        /// </summary>
        public void InitDataTables()
        {
            InitDataTableReminderTexts();
            FillDataTables();
        }

        //Initialize datatable for ReminderTexts
        private DataTable InitDataTableReminderTexts()
        {
            this.dtRemindersTexts = new DataTable("RemindersTexts");

            this.dtRemindersTexts.Columns.Add("ReminderNbr", typeof(string));
            this.dtRemindersTexts.Columns.Add("Language", typeof(string));
            this.dtRemindersTexts.Columns.Add("Description", typeof(string));
            this.dtRemindersTexts.Columns.Add("Heading", typeof(string));
            this.dtRemindersTexts.Columns.Add("HeadingText", typeof(string));
            this.dtRemindersTexts.Columns.Add("ClosingText", typeof(string));

            this.dtRemindersTexts.Clear();
            return dtRemindersTexts;
        }

        private void FillDataTables()
        {
            foreach (stReminderText clsRemText in this.m_dictReminderTexts.Values)
            {
                // Rows.Add() with no arguments creates and attaches an empty row, which is then
                // filled in place; one row results per dictionary entry, in the dictionary's
                // enumeration order.
                DataRow dr = this.dtRemindersTexts.Rows.Add();
                dr["ReminderNbr"] = clsRemText.StReminderTextNbr;
                dr["Language"] = clsRemText.StReminderTextLanguage;
                dr["Description"] = clsRemText.StReminderTextDescription;
                dr["Heading"] = clsRemText.StReminderTextHeading;
                dr["HeadingText"] = clsRemText.StReminderTextHeadingText;
                dr["ClosingText"] = clsRemText.StReminderTextClosingText;
            }
        }

        /// <summary>
        /// Returns null until InitDataTables has run; setting it only swaps the reference, and the
        /// next InitDataTables builds a new table again.
        /// </summary>
        public DataTable DtRemindersTexts { get => dtRemindersTexts; set => dtRemindersTexts = value; }
    }
}
