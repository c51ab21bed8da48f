/*
 * Reads a reminder run from an XML file (the sending company, each client to be reminded and that
 * client's overdue invoices) and turns it into three DataTables. ReadXML fills nested structs held
 * in dictionaries: one company under key 0, and reminders under keys 1..n, each carrying its own
 * dictionary of invoices. InitDataTables then builds the Company, Reminders and Invoices tables
 * and copies the structs into rows. It finishes by summing each client's invoice amounts into its
 * reminder row. ReadXML must be called before InitDataTables, and the tables link reminders to
 * invoices only through the ClientCode column.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Xml;
using System.Windows.Forms;
using System.Threading;

namespace CalleTix
{
    /// <summary>
    /// Keeps the parsed structs and the tables built from them in instance fields, so an instance
    /// holds the data of the file it read last.
    /// </summary>
    internal class clsReminders
    {
        /// <summary>
        /// One client to be reminded, with address and contact data as raw strings plus the
        /// invoices read from its RemindedInvoices element. Because this is a struct, a copy taken
        /// from the dictionary gets its own string fields but shares the same invoice dictionary
        /// reference.
        /// </summary>
        public struct stReminder
        {
            private string stClientCode;
            private string stClientLanguage;
            private string stClientCompany;
            private string stClientName;
            private string stClientName2;
            private string stClientStreet;
            private string stClientPostcode;
            private string stClientCity;
            private string stClientCountry;
            private string stClientPhone;
            private string stClientFax;
            private string stClientEmail;
            private Dictionary<int, stInvoice> stRemindedInvoices;

            public string StClientCode
            {
                get { return stClientCode; }
                set { stClientCode = value; }
            }
            public string StClientLanguage
            {
                get { return stClientLanguage; }
                set { stClientLanguage = value; }
            }
            public string StClientCompany
            {
                get { return stClientCompany; }
                set { stClientCompany = value; }
            }
            public string StClientName
            {
                get { return stClientName; }
                set { stClientName = value; }
            }
            public string StClientName2
            {
                get { return stClientName2; }
                set { stClientName2 = value; }
            }
            public string StClientStreet
            {
                get { return stClientStreet; }
                set { stClientStreet = value; }
            }
            public string StClientPostcode
            {
                get { return stClientPostcode; }
                set { stClientPostcode = value; }
            }
            public string StClientCity
            {
                get { return stClientCity; }
                set { stClientCity = value; }
            }
            public string StClientCountry
            {
                get { return stClientCountry; }
                set { stClientCountry = value; }
            }
            public string StClientPhone
            {
                get { return stClientPhone; }
                set { stClientPhone = value; }
            }
            public string StClientFax
            {
                get { return stClientFax; }
                set { stClientFax = value; }
            }
            public string StClientEmail
            {
                get { return stClientEmail; }
                set { stClientEmail = value; }
            }
            public Dictionary<int, stInvoice> StRemindedInvoices
            {
                get { return stRemindedInvoices; }
                set { stRemindedInvoices = value; }
            }

        }

        /// <summary>
        /// Sender details read from the PACompany element; every field is stored as text with no
        /// check of its format.
        /// </summary>
        public struct stCompany
        {
            private string stCompanyName;
            private string stCompanyStreet;
            private string stCompanyStreet2;
            private string stCompanyPostalCode;
            private string stCompanyCity;
            private string stCompanyTelephone;
            private string stCompanyFax;
            private string stCompanyEmail;
            private string stCompanyVATNbr;
            private string stCompanyAccountNbr;
            private string stCompanyIBANNbr;
            private string stCompanyBICNbr;
            private string stCompanyWebsite;

            public string StCompanyName
            {
                get { return stCompanyName; }
                set { stCompanyName = value; }
            }
            
            public string StCompanyStreet
            {
                get { return stCompanyStreet; }
                set { stCompanyStreet = value; }    
            }

            public string StCompanyStreet2
            {
                get { return stCompanyStreet2; }
                set { stCompanyStreet2 = value; }    
            }

            public string StCompanyPostalCode
            {
                get { return stCompanyPostalCode; }
                set { stCompanyPostalCode = value; }    
            }

            public string StCompanyCity
            {
                get { return stCompanyCity; }
                set { stCompanyCity = value; }    
            }

            public string StCompanyTelephone
            {
                get { return stCompanyTelephone; }
                set { stCompanyTelephone = value; }    
            }

            public string StCompanyFax
            {
                get { return stCompanyFax; }
                set { stCompanyFax = value; }    
            }

            public string StCompanyEmail
            {
                get { return stCompanyEmail; }
                set { stCompanyEmail = value; }    
            }

            public string StCompanyVATNbr
            {
                get { return stCompanyVATNbr; }
                set { stCompanyVATNbr = value; }    
            }

            public string StCompanyAccountNbr
            {
                get { return stCompanyAccountNbr; }
                set { stCompanyAccountNbr = value; }    
            }

            public string StCompanyIBANNbr
            {
                get { return stCompanyIBANNbr; }
                set { stCompanyIBANNbr = value; }    
            }

            public string StCompanyBICNbr
            {
                get { return stCompanyBICNbr; }
                set { stCompanyBICNbr = value; }    
            }

            public string StCompanyWebsite
            {
                get { return stCompanyWebsite; }
                set { stCompanyWebsite = value; }    
            }


        }
        /// <summary>
        /// One overdue invoice line. ReadXML parses the numeric and boolean fields from text, and
        /// any value that fails to parse is stored as 0 or false.
        /// </summary>
        public struct stInvoice
        {
            private int stInvoiceLine;
            private string stInvoiceClientCode;
            private string stInvoiceCode;
            private string stInvoiceDocNbr;
            private string stInvoiceDate;
            private string stInvoiceDueDate;
            private string stInvoiceDescription;
            private double stInvoiceDebit;
            private double stInvoiceCredit;
            private string stInvoiceCurrency;
            private int stInvoiceDays;
            private int stReminderNbr;
            private long stInvoiceTickoff;
            private double stInvoiceAmountExpired;
            private double stInvoiceAmountToPay;
            private bool stInvoicePaid;
            private bool stInvoiceDirectDebit;

            public int StInvoiceLine
            {
                get { return stInvoiceLine; }
                set { stInvoiceLine = value; }
            }
            public string StInvoiceCode
            {
                get { return stInvoiceCode; }
                set { stInvoiceCode = value; }
            }
            public string StInvoiceDocNbr
            {
                get { return stInvoiceDocNbr; }
                set { stInvoiceDocNbr = value; }
            }
            public string StInvoiceDate
            {
                get { return stInvoiceDate; }
                set { stInvoiceDate = value; }
            }
            public string StInvoiceDueDate
            {
                get { return stInvoiceDueDate; }
                set { stInvoiceDueDate = value; }
            }
            public string StInvoiceDescription
            {
                get { return stInvoiceDescription; }
                set { stInvoiceDescription = value; }
            }
            public double StInvoiceDebit
            {
                get { return stInvoiceDebit; }
                set { stInvoiceDebit = value; }
            }
            public double StInvoiceCredit
            {
                get { return stInvoiceCredit; }
                set { stInvoiceCredit = value; }
            }
            public string StInvoiceCurrency
            {
                get { return stInvoiceCurrency; }
                set { stInvoiceCurrency = value; }
            }
            public int StInvoiceDays
            {
                get { return stInvoiceDays; }
                set { stInvoiceDays = value; }
            }
            public int StReminderNbr
            {
                get { return stReminderNbr; }
                set { stReminderNbr = value; }
            }
            public long StInvoiceTickoff
            {
                get { return stInvoiceTickoff; }
                set { stInvoiceTickoff = value; }
            }
            public double StInvoiceAmountExpired
            {
                get { return stInvoiceAmountExpired; }
                set { stInvoiceAmountExpired = value; }
            }
            public double StInvoiceAmountToPay
            {
                get { return stInvoiceAmountToPay; }
                set { stInvoiceAmountToPay = value; }
            }
            public bool StInvoicePaid
            {
                get { return stInvoicePaid; }
                set { stInvoicePaid = value; }
            }
            public bool StInvoiceDirectDebit
            {
                get { return stInvoiceDirectDebit; }
                set { stInvoiceDirectDebit = value; }
            }

            public string StInvoiceClientCode { get => stInvoiceClientCode; set => stInvoiceClientCode = value; }
        }
        /// <summary>
        /// Reminders are keyed 1..n in the order their PAReminder elements appear. The company
        /// dictionary holds a single entry under key 0.
        /// </summary>
        private Dictionary<int, stReminder> m_dictReminders;
        private Dictionary<int, stInvoice> m_dictInvoices;
        private Dictionary<int, stCompany> m_dictCompany;

        /// <summary>
        /// Built by InitDataTables and null before it runs; the public properties at the end expose
        /// them and also allow them to be replaced.
        /// </summary>
        private DataTable dtReminders;
        private DataTable dtInvoices;
        private DataTable dtCompany;

        /// <summary>
        /// Loads company details and every PAReminder from one XML file into the dictionaries.
        /// Throws if either the PACompany or the CalleTix node is absent, because
        /// SelectSingleNode then returns null and the loops below dereference it. Calling it again
        /// replaces both dictionaries, so earlier results are dropped.
        /// </summary>
        public void ReadXML(string strXMLFilename)
        {
            XmlDocument xmlDoc = new XmlDocument();
            // Load throws on an unreadable file or malformed XML before any dictionary is touched,
            // so data from an earlier call is kept in that case.
            xmlDoc.Load(strXMLFilename);

            // The //Name XPath form searches the whole document, so these elements need not be the
            // root; if several exist, only the first of each is used.
            XmlNode reminders = xmlDoc.SelectSingleNode("//CalleTix");
            XmlNode company = xmlDoc.SelectSingleNode("//PACompany");

            // The dictionaries are replaced here, before the company node is dereferenced; if
            // PACompany is missing, the later throw leaves these new, empty dictionaries behind.
            m_dictReminders = new Dictionary<int, stReminder>();
            m_dictReminders.Clear();
            m_dictCompany = new Dictionary<int, stCompany>();
            m_dictCompany.Clear();

            // The decimal separator of the current thread's culture decides below how the Debit,
            // Credit and amount values are parsed.
            string stDecimalsep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;

            //First Get-XML Company root attributes and load them to class
            stCompany stcCompanyAttributes = new stCompany();

            //Second, Get all the Company child nodes and add them to the struct
            foreach (XmlNode x in company.ChildNodes)
            {
                // Unknown child names fall through the switch and are ignored; a repeated element
                // overwrites the earlier value.
                switch (x.Name)
                {
                    case "CompanyName":
                        stcCompanyAttributes.StCompanyName = x.InnerText;
                        break;
                    case "CompanyStreet":
                        stcCompanyAttributes.StCompanyStreet = x.InnerText;
                        break;
                    case "CompanyStreet2":
                        stcCompanyAttributes.StCompanyStreet2 = x.InnerText;
                        break;
                    case "CompanyPostalCode":
                        stcCompanyAttributes.StCompanyPostalCode = x.InnerText;
                        break;
                    case "CompanyCity":
                        stcCompanyAttributes.StCompanyCity = x.InnerText;
                        break;
                    case "CompanyTelephone":
                        stcCompanyAttributes.StCompanyTelephone = x.InnerText;
                        break;
                    case "CompanyFax":
                        stcCompanyAttributes.StCompanyFax = x.InnerText;
                        break;
                    case "CompanyEmail":
                        stcCompanyAttributes.StCompanyEmail = x.InnerText;
                        break;
                    case "CompanyVATNbr":
                        stcCompanyAttributes.StCompanyVATNbr = x.InnerText;
                        break;
                    case "CompanyAccountNbr":
                        stcCompanyAttributes.StCompanyAccountNbr = x.InnerText;
                        break;
                    case "CompanyIBANNbr":
                        stcCompanyAttributes.StCompanyIBANNbr = x.InnerText;
                        break;
                    case "CompanyBICNbr":
                        stcCompanyAttributes.StCompanyBICNbr = x.InnerText;
                        break;
                    case "CompanyWebsite":
                        stcCompanyAttributes.StCompanyWebsite = x.InnerText;
                        break;

                }
            }

            //Third, Store the Company child nodes to the dictionary
            m_dictCompany.Add(0, stcCompanyAttributes);

            //Then read every PAReminder node and its child nodes
            foreach (XmlNode x in reminders.ChildNodes)
            {
                // Only PAReminder children become reminders; anything else under CalleTix is
                // skipped.
                if (x.Name == "PAReminder")
                {
                    // A new struct for each PAReminder, so fields that one client leaves unset
                    // stay null rather than carrying over from the previous client.
                    stReminder stReminderAttributes = new stReminder();
                    // Children are handled in document order. This matters for ClientCode, which
                    // has to be set before RemindedInvoices is read.
                    foreach (XmlNode y in x.ChildNodes)
                    {
                        switch (y.Name)
                        {
                            case "ClientCode":
                                stReminderAttributes.StClientCode = y.InnerText;
                                break;
                            case "Language":
                                stReminderAttributes.StClientLanguage = y.InnerText;
                                break;
                            case "ClientCompany":
                                stReminderAttributes.StClientCompany = y.InnerText;
                                break;
                            case "ClientName":
                                stReminderAttributes.StClientName = y.InnerText;
                                break;
                            case "ClientName2":
                                stReminderAttributes.StClientName2 = y.InnerText;
                                break;
                            case "ClientStreet":
                                stReminderAttributes.StClientStreet = y.InnerText;
                                break;
                            case "ClientPostCode":
                                stReminderAttributes.StClientPostcode = y.InnerText;
                                break;
                            case "ClientCity":
                                stReminderAttributes.StClientCity = y.InnerText;
                                break;
                            case "ClientCountry":
                                stReminderAttributes.StClientCountry = y.InnerText;
                                break;
                            case "ClientPhone":
                                stReminderAttributes.StClientPhone = y.InnerText;
                                break;
                            case "ClientFax":
                                stReminderAttributes.StClientFax = y.InnerText;
                                break;
                            case "ClientEmail":
                                stReminderAttributes.StClientEmail = y.InnerText;
                                break;

                            //Read RemindedInvoices node and its child
                            case "RemindedInvoices":
                                // A new dictionary is made for each RemindedInvoices element, so
                                // each reminder owns its own invoice set. The reference stored in
                                // the reminder is that same object, so later changes through
                                // m_dictInvoices would show up in the last reminder read. A
                                // reminder with no RemindedInvoices element keeps a null invoice
                                // dictionary, which FillDataTables reads as no invoices.
                                m_dictInvoices = new Dictionary<int, stInvoice>();
                                m_dictInvoices.Clear();

                                foreach (XmlNode z in y.ChildNodes)
                                {
                                    if (z.Name == "RemindedInvoice")
                                    {
                                        stInvoice stInvoiceAttributes = new stInvoice();

                                        // These scratch variables are reused across the switch
                                        // cases. Each TryParse overwrites its out value, writing 0
                                        // or false on failure, so a bad entry never inherits the
                                        // previous field's number.
                                        int intInvoiceLine = 0;
                                        long longInvoiceTickoff = 0;
                                        double doubleNumbers = 0;
                                        bool boolStatus = false;

                                        //Read RemindedInvoice "RemindedInvoice_Nbr" attribute
                                        int.TryParse(z.Attributes[0].Value, out intInvoiceLine);
                                        // The line number comes from the first attribute of
                                        // RemindedInvoice by position, whatever that attribute is
                                        // called; a non-numeric value gives 0.
                                        stInvoiceAttributes.StInvoiceLine = intInvoiceLine;
                                        // Copies the client code already read for this reminder.
                                        // ClientCode must come before RemindedInvoices in the XML
                                        // for the invoice to carry the code, which is the only
                                        // thing that later ties its row to the reminder row.
                                        stInvoiceAttributes.StInvoiceClientCode = stReminderAttributes.StClientCode;


                                        //Get "RemindedInvoice" Childnodes
                                        foreach (XmlNode w in z.ChildNodes)
                                        {
                                            // Invoice child elements with other names are ignored,
                                            // and an element that appears twice keeps its last
                                            // value.
                                            switch (w.Name)
                                            {
                                                case "Code":
                                                    stInvoiceAttributes.StInvoiceCode = w.InnerText;
                                                    break;
                                                case "DocNbr":
                                                    stInvoiceAttributes.StInvoiceDocNbr = w.InnerText;
                                                    break;
                                                case "InvoiceDate":
                                                    stInvoiceAttributes.StInvoiceDate = w.InnerText;
                                                    break;
                                                case "DueDate":
                                                    stInvoiceAttributes.StInvoiceDueDate = w.InnerText;
                                                    break;
                                                case "Description":
                                                    stInvoiceAttributes.StInvoiceDescription = w.InnerText;
                                                    break;
                                                case "Debit":
                                                    // When the culture uses a dot, commas become dots
                                                    // first, so "12,50" parses as 12.5. In other
                                                    // cultures the text is parsed as it stands under the
                                                    // current culture's rules. The same pattern repeats
                                                    // for Credit, AmountExpired and AmountToPay.
                                                    if (stDecimalsep == ".")
                                                        double.TryParse(w.InnerText.Replace(",", "."), out doubleNumbers);
                                                    else
                                                        double.TryParse(w.InnerText, out doubleNumbers);

                                                    // doubleNumbers is 0 here when the text could not be
                                                    // parsed, because TryParse resets its out value on
                                                    // failure.
                                                    stInvoiceAttributes.StInvoiceDebit = doubleNumbers;
                                                    break;
                                                case "Credit":
                                                    if (stDecimalsep == ".")
                                                        double.TryParse(w.InnerText.Replace(",", "."), out doubleNumbers);
                                                    else
                                                        double.TryParse(w.InnerText, out doubleNumbers);

                                                    stInvoiceAttributes.StInvoiceCredit = doubleNumbers;
                                                    break;
                                                case "Currency":
                                                    stInvoiceAttributes.StInvoiceCurrency = w.InnerText;
                                                    break;
                                                case "Days":
                                                    // intInvoiceLine is reused here and for ReminderNbr;
                                                    // StInvoiceLine was stored before this loop, so
                                                    // overwriting the variable no longer affects it.
                                                    int.TryParse(w.InnerText, out intInvoiceLine);
                                                    stInvoiceAttributes.StInvoiceDays = intInvoiceLine;
                                                    break;
                                                case "ReminderNbr":
                                                    int.TryParse(w.InnerText, out intInvoiceLine);
                                                    stInvoiceAttributes.StReminderNbr = intInvoiceLine;
                                                    break;
                                                case "Tickoff":
                                                    // Tickoff is parsed as a 64-bit integer with no
                                                    // culture adjustment, so text holding separators or
                                                    // a decimal point stores 0.
                                                    long.TryParse(w.InnerText, out longInvoiceTickoff);
                                                    stInvoiceAttributes.StInvoiceTickoff = longInvoiceTickoff;
                                                    break;
                                                case "AmountExpired":
                                                    if (stDecimalsep == ".")
                                                        double.TryParse(w.InnerText.Replace(",", "."), out doubleNumbers);
                                                    else
                                                        double.TryParse(w.InnerText, out doubleNumbers);

                                                    stInvoiceAttributes.StInvoiceAmountExpired = doubleNumbers;
                                                    break;
                                                case "AmountToPay":
                                                    if (stDecimalsep == ".")
                                                        double.TryParse(w.InnerText.Replace(",", "."), out doubleNumbers);
                                                    else
                                                        double.TryParse(w.InnerText, out doubleNumbers);

                                                    stInvoiceAttributes.StInvoiceAmountToPay = doubleNumbers;
                                                    break;
                                                case "Paid":
                                                    // bool.TryParse accepts only true or false, ignoring
                                                    // case and surrounding spaces; other text, such as 1
                                                    // or yes, yields false.
                                                    bool.TryParse(w.InnerText, out boolStatus);
                                                    stInvoiceAttributes.StInvoicePaid = boolStatus;
                                                    break;
                                                case "DirectDebit":
                                                    bool.TryParse(w.InnerText, out boolStatus);
                                                    stInvoiceAttributes.StInvoiceDirectDebit = boolStatus;
                                                    break;
                                            }
                                        }
                                        //Add RemindedInvoice to dictionary with no. of items as the key and add stInvoice struct
                                        m_dictInvoices.Add(m_dictInvoices.Count + 1, stInvoiceAttributes);
                                    }
                                }
                                // after RemindedInvoices, Store the invoices dictionary into the reminder
                                stReminderAttributes.StRemindedInvoices = m_dictInvoices;
                                break;
                        }
                    }
                    //after all child nodes, Store the reminder into the dictionary with no. of items as key
                    m_dictReminders.Add(m_dictReminders.Count + 1, stReminderAttributes);
                }
            }
        }

        /// <summary>
        /// All three tables must exist before FillDataTables writes into them. Each call creates
        /// new, empty tables, so rows are not duplicated across calls. ReadXML must have filled the
        /// dictionaries first, or the company loop reads a null dictionary.
        /// </summary>
        public void InitDataTables()
        {
            InitDataTableCompany();
            InitDataTableReminder();
            InitDataTableInvoices();
            FillDataTables();
        }

        //Initialize datatable for Reminders
        private DataTable InitDataTableReminder()
        {
            // Reminder rows carry the client data plus five computed columns, which FillDataTables
            // seeds with defaults and CalculateReminderTotals updates.
            this.dtReminders = new DataTable("Reminders");

            this.dtReminders.Columns.Add("ClientCode", typeof(string));
            this.dtReminders.Columns.Add("Language", typeof(string));
            this.dtReminders.Columns.Add("Company", typeof(string));
            this.dtReminders.Columns.Add("Name", typeof(string));
            this.dtReminders.Columns.Add("Name2", typeof(string));
            this.dtReminders.Columns.Add("Street", typeof(string));
            this.dtReminders.Columns.Add("Postcode", typeof(string));
            this.dtReminders.Columns.Add("City", typeof(string));
            this.dtReminders.Columns.Add("Country", typeof(string));
            this.dtReminders.Columns.Add("Phone", typeof(string));
            this.dtReminders.Columns.Add("Fax", typeof(string));
            this.dtReminders.Columns.Add("Email", typeof(string));
            this.dtReminders.Columns.Add("InvoicesTotal", typeof(double));
            this.dtReminders.Columns.Add("InvoicesTotalExpired", typeof(double));
            // Highest ReminderNbr among the client's invoices, or 0 when the client has none.
            this.dtReminders.Columns.Add("MaxReminderNbr", typeof(int));
            this.dtReminders.Columns.Add("Status", typeof(string));
            this.dtReminders.Columns.Add("Selected", typeof(bool));

            this.dtReminders.Clear();
            return this.dtReminders;
        }

        //Initialize datatable for Company
        private DataTable InitDataTableCompany()
        {
            this.dtCompany = new DataTable("Company");

            this.dtCompany.Columns.Add("CompanyName", typeof(string));
            this.dtCompany.Columns.Add("CompanyStreet", typeof(string));
            this.dtCompany.Columns.Add("CompanyStreet2", typeof(string));
            this.dtCompany.Columns.Add("CompanyPostalCode", typeof(string));
            this.dtCompany.Columns.Add("CompanyCity", typeof(string));
            this.dtCompany.Columns.Add("CompanyTelephone", typeof(string));
            this.dtCompany.Columns.Add("CompanyFax", typeof(string));
            this.dtCompany.Columns.Add("CompanyEmail", typeof(string));
            this.dtCompany.Columns.Add("CompanyVATNbr", typeof(string));
            this.dtCompany.Columns.Add("CompanyAccountNbr", typeof(string));
            this.dtCompany.Columns.Add("CompanyIBANNbr", typeof(string));
            this.dtCompany.Columns.Add("CompanyBICNbr", typeof(string));
            this.dtCompany.Columns.Add("CompanyWebsite", typeof(string));

            this.dtCompany.Clear();
            return this.dtCompany;
        }

        //Initialize datatable for Invoices
        private DataTable InitDataTableInvoices()
        {
            this.dtInvoices = new DataTable("Invoices");
            // These column names are the keys used by FillDataTables and CalculateReminderTotals,
            // so renaming one means changing it in those places too.
            this.dtInvoices.Columns.Add("InvoiceLine", typeof(int));
            this.dtInvoices.Columns.Add("ClientCode", typeof(string));
            this.dtInvoices.Columns.Add("InvoiceCode", typeof(string));
            this.dtInvoices.Columns.Add("InvoiceDocNbr", typeof(string));
            this.dtInvoices.Columns.Add("Date", typeof(string));
            this.dtInvoices.Columns.Add("DueDate", typeof(string));
            this.dtInvoices.Columns.Add("Description", typeof(string));
            this.dtInvoices.Columns.Add("Debit", typeof(double));
            this.dtInvoices.Columns.Add("Credit", typeof(double));
            this.dtInvoices.Columns.Add("Currency", typeof(string));
            this.dtInvoices.Columns.Add("Days", typeof(int));
            this.dtInvoices.Columns.Add("ReminderNbr", typeof(int));
            this.dtInvoices.Columns.Add("Tickoff", typeof(long));
            this.dtInvoices.Columns.Add("AmountExpired", typeof(double));
            this.dtInvoices.Columns.Add("AmountToPay", typeof(double));
            this.dtInvoices.Columns.Add("Paid", typeof(bool));
            this.dtInvoices.Columns.Add("DirectDebit", typeof(bool));

            this.dtInvoices.Clear();
            return this.dtInvoices;
        }

        //Populate a datatable with the reminders and invoices
        private void FillDataTables()
        {
            //Populate the Company dictionary to the class datatable
            foreach (stCompany clSCompany in this.m_dictCompany.Values)
            {
                // After ReadXML, m_dictCompany holds exactly one entry, so this table ends up with
                // one row.
                DataRow dr = this.dtCompany.Rows.Add();
                dr["CompanyName"] = clSCompany.StCompanyName;
                dr["CompanyStreet"] = clSCompany.StCompanyStreet;
                dr["CompanyStreet2"] = clSCompany.StCompanyStreet2;
                dr["CompanyPostalCode"] = clSCompany.StCompanyPostalCode;
                dr["CompanyCity"] = clSCompany.StCompanyCity;
                dr["CompanyTelephone"] = clSCompany.StCompanyTelephone;
                dr["CompanyFax"] = clSCompany.StCompanyFax;
                dr["CompanyEmail"] = clSCompany.StCompanyEmail;
                dr["CompanyVATNbr"] = clSCompany.StCompanyVATNbr;
                dr["CompanyAccountNbr"] = clSCompany.StCompanyAccountNbr;
                dr["CompanyIBANNbr"] = clSCompany.StCompanyIBANNbr;
                dr["CompanyBICNbr"] = clSCompany.StCompanyBICNbr;
                dr["CompanyWebsite"] = clSCompany.StCompanyWebsite;
            }

            //Populate the Reminder dictionary to the class datatable
            foreach (stReminder clSReminder in this.m_dictReminders.Values)
            {
                // One row per reminder. The reminder's invoice set is not stored here; it is
                // flattened into the separate Invoices table below.
                DataRow dr = this.dtReminders.Rows.Add();
                dr["ClientCode"] = clSReminder.StClientCode;
                dr["Language"] = clSReminder.StClientLanguage;
                dr["Company"] = clSReminder.StClientCompany;
                dr["Name"] = clSReminder.StClientName;
                dr["Name2"] = clSReminder.StClientName2;
                dr["Street"] = clSReminder.StClientStreet;
                dr["Postcode"] = clSReminder.StClientPostcode;
                dr["City"] = clSReminder.StClientCity;
                dr["Country"] = clSReminder.StClientCountry;
                dr["Phone"] = clSReminder.StClientPhone;
                dr["Fax"] = clSReminder.StClientFax;
                dr["Email"] = clSReminder.StClientEmail;

                // The totals start at 0 so that CalculateReminderTotals can add invoice amounts
                // onto them; a reminder with no matching invoices keeps these zeros.
                dr["InvoicesTotal"] = 0;
                dr["InvoicesTotalExpired"] = 0;
                dr["MaxReminderNbr"] = 0;
                dr["Status"] = "Queued";
                dr["Selected"] = false;

                //Populate the RemindedInvoice dictionary to the class datatable
                foreach (stInvoice clSInvoice in (clSReminder.StRemindedInvoices ?? new Dictionary<int, stInvoice>()).Values)
                {
                    // Invoices from all reminders go into the one Invoices table, one row each, in
                    // the order they were read.
                    DataRow rowinv = this.dtInvoices.Rows.Add();
                    rowinv["InvoiceLine"] = clSInvoice.StInvoiceLine;
                    // This ClientCode is the value CalculateReminderTotals filters on to find the
                    // invoice again for its reminder.
                    rowinv["ClientCode"] = clSInvoice.StInvoiceClientCode;
                    rowinv["InvoiceCode"] = clSInvoice.StInvoiceCode;
                    rowinv["InvoiceDocNbr"] = clSInvoice.StInvoiceDocNbr;
                    rowinv["Date"] = clSInvoice.StInvoiceDate;
                    rowinv["DueDate"] = clSInvoice.StInvoiceDueDate;
                    rowinv["Description"] = clSInvoice.StInvoiceDescription;
                    rowinv["Debit"] = clSInvoice.StInvoiceDebit;
                    rowinv["Credit"] = clSInvoice.StInvoiceCredit;
                    rowinv["Currency"] = clSInvoice.StInvoiceCurrency;
                    rowinv["Days"] = clSInvoice.StInvoiceDays;
                    rowinv["ReminderNbr"] = clSInvoice.StReminderNbr;
                    rowinv["Tickoff"] = clSInvoice.StInvoiceTickoff;
                    rowinv["AmountExpired"] = clSInvoice.StInvoiceAmountExpired;
                    rowinv["AmountToPay"] = clSInvoice.StInvoiceAmountToPay;
                    rowinv["Paid"] = clSInvoice.StInvoicePaid;
                    rowinv["DirectDebit"] = clSInvoice.StInvoiceDirectDebit;
                }
            }
            // Runs last because it reads the reminder and invoice rows just added.
            CalculateReminderTotals();
        }

        /// <summary>
        /// For each reminder row, adds up the AmountToPay and AmountExpired of every invoice row
        /// with the same ClientCode and records the highest ReminderNbr among them. Example: two
        /// invoices for client C1, with AmountToPay 100 and 50, AmountExpired 100 and 0, and
        /// ReminderNbr 1 and 2, give InvoicesTotal 150, InvoicesTotalExpired 100 and MaxReminderNbr
        /// 2.
        /// </summary>
        private void CalculateReminderTotals()
        {
            double doubleinvtotal = 0;
            double doubleinvtotalexp = 0;
            double doubleinvtopay = 0;
            double doubleinvexp = 0;
            int intinvreminderno = 0;
            int intmaxreminderno = 0;

            // The null checks make it return without effect if the tables were never built or were
            // set to null through the properties.
            if (this.dtReminders != null && this.dtInvoices != null)
            {
                foreach (DataRow drreminder in this.dtReminders.Rows)
                {
                    // The sums need no reset here because they are read back from the row, which
                    // starts at 0; only the running maximum lives in a local.
                    intmaxreminderno = 0; //reset max. number per reminder

                    // Matching is by ClientCode text alone, with single quotes doubled so a code
                    // like A'B stays a valid filter expression. Two reminders with the same code
                    // therefore both receive the totals of all invoices for that code.
                    foreach (DataRow drrinvoices in this.dtInvoices.Select("ClientCode='" + drreminder["ClientCode"].ToString().Replace("'", "''") + "'"))
                    {
                        // The running totals are read back from the row, turned into text and
                        // parsed again, so each pass adds one invoice on top of what earlier
                        // passes stored. A value that fails to parse counts as 0.
                        double.TryParse(drreminder["InvoicesTotal"].ToString(), out doubleinvtotal);
                        double.TryParse(drreminder["InvoicesTotalExpired"].ToString(), out doubleinvtotalexp);
                        double.TryParse(drrinvoices["AmountToPay"].ToString(), out doubleinvtopay);
                        double.TryParse(drrinvoices["AmountExpired"].ToString(), out doubleinvexp);
                        int.TryParse(drrinvoices["ReminderNbr"].ToString(), out intinvreminderno);
                        // The maximum starts at 0, so a zero or negative ReminderNbr never raises
                        // it.
                        if (intinvreminderno > intmaxreminderno)
                        {
                            intmaxreminderno = intinvreminderno; // get max.total number per reminder
                        }
                        

                        // Storing values to datarow fields
                        drreminder.BeginEdit();
                        // The three columns are written between BeginEdit and EndEdit, so they
                        // change as one edit of the row.
                        drreminder["InvoicesTotal"] = doubleinvtotal + doubleinvtopay;
                        drreminder["InvoicesTotalExpired"] = doubleinvtotalexp + doubleinvexp;
                        drreminder["MaxReminderNbr"] = intmaxreminderno;
                        drreminder.EndEdit();
                    }
                }

            }
        }




        /// <summary>
        /// These return null until InitDataTables has run. Setting them only swaps the reference,
        /// and the next InitDataTables builds new tables again.
        /// </summary>
        public DataTable DtReminders { get => dtReminders; set => dtReminders = value; }
        public DataTable DtInvoices { get => dtInvoices; set => dtInvoices = value; }
        public DataTable DtCompany { get => dtCompany; set => dtCompany = value; }
    }
}
