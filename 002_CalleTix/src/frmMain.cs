/*
 * Runs as a helper launched with at least two command-line arguments: a language code and the path
 * of a reminders XML file, plus an optional third argument "Settings". The folder of that XML file
 * is the working folder for settings, reminder texts, mail texts, the history file, the GDPR list
 * and the PDF subfolder. The constructor loads the reminders and reminder texts, then fills a grid
 * of reminders with a checkbox for each row, and a history view. The history is loaded through XPO
 * into a hidden grid, then copied as strings into the visible GDPR grid, where clients on the GDPR
 * list are masked. Sending makes a PDF for each selected reminder, mails it, adds a history record
 * and rebuilds the masked grid.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Grid;
using System.Data;
using System.Security.Principal;
using DevExpress.Xpo;
using DevExpress.Xpo.DB;

namespace CalleTix
{
    /// <summary>
    /// Main form for TordeDor Reminders
    /// </summary>
    public partial class frmMain : Form
    {
        //Global vars
        private string _strPALanguage;              //1    
        /// <summary>
        /// Second argument: full path of the reminders XML. Its DirectoryName becomes both the
        /// settings location and the working folder.
        /// </summary>
        private string _strRemindersXML;            //2    
        /// <summary>
        /// True only when the third argument is exactly "Settings" (case-sensitive). In that mode
        /// no reminders are loaded and the Send, Report and Reminder Texts buttons are hidden.
        /// </summary>
        private bool _blnSettings = false;          //3    
        /// <summary>
        /// Folder of the reminders XML, handed to the mail texts dialog.
        /// </summary>
        private string _strWorkingFolder;
        /// <summary>
        /// Stays null in Settings mode, because the constructor skips loading reminders there.
        /// </summary>
        private clsReminders _clsReminders;
        private clsSettingsXML _clsSettings;
        private clsReminderTexts _clsReminderTexts;

        /// <summary>
        /// Filled from _clsReminders.DtReminders in InitDataGridToSend and bound to the reminders
        /// grid.
        /// </summary>
        private DataTable dataTableToSend;
        private DataTable dataTableToSendDetail;
  
        /// <summary>
        /// Init
        /// </summary>
        /// <remarks>All parameters will be set here</remarks>
        /// <param name="args">string[]</param>
        public frmMain(string[] args)
        {
            //Set values for the variables: all the parameters are optional
            if (args.Length > 0) { this._strPALanguage = args[0]; } //1
            // args[0] is read before the length check below, which is why the check has to cover
            // the zero-argument case as well.
            if (args.Length > 1) { this._strRemindersXML = args[1]; } //2
            if (args.Length > 2 && args[2] == "Settings") { _blnSettings = true; } //3
            // With zero or one argument there is no reminders path, so the process ends right
            // after the message, with exit code 0.
            if (args.Length == 0 || args.Length == 1)
            {
                MessageBox.Show("This Program can only be run from within TordeDor", "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Environment.Exit(0);
            }
            //Init reminders list
            if (_blnSettings == false)
            {
                // ReadXML must run before InitDataTables on the same instance.
                _clsReminders = new clsReminders();
                _clsReminders.ReadXML(_strRemindersXML);
                _clsReminders.InitDataTables();
            }
            //Init settings class
            _clsSettings = new clsSettingsXML();
            // Only the folder of this path is used. Later lookups join file names to it with a
            // backslash.
            System.IO.FileInfo fi = new System.IO.FileInfo(_strRemindersXML);
            _clsSettings.SettingsLocation = fi.DirectoryName;
            _strWorkingFolder = fi.DirectoryName;
            //Init reminder texts
            System.IO.FileInfo fiTexts = new System.IO.FileInfo(fi.DirectoryName + @"\" + @"PAReminderTexts.XML");
            // The reminder texts file must sit next to the reminders XML. If it is missing, the
            // program stops even in Settings mode.
            if (fiTexts.Exists == true)
            {
                _clsReminderTexts = new clsReminderTexts();
                _clsReminderTexts.ReadXML(fi.DirectoryName + @"\" + @"PAReminderTexts.XML");
                _clsReminderTexts.InitDataTables();
            }
            else
            {
                MessageBox.Show(fiTexts.FullName + " not found", "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Error);
                Environment.Exit(0);
            }
            fi = null;
            fiTexts = null;
            //Init form
            InitializeComponent();
            //Disable some buttons when Settings is shown
            if (_blnSettings == true)
            {
                // In Settings mode only Settings, Mail Texts and Close stay visible, and the grids
                // are left unbound.
                simpleButtonReminderTexts.Visible = false;
                simpleButtonSend.Visible = false;
                simpleButtonReport.Visible = false;
            }
            else
            {
                // Runs after InitializeComponent because both methods configure designer-created
                // grids.
                InitDataGridToSend();
                InitHistory();
            }
        }

        /// <summary>
        /// Init gridcontrol for to send
        /// </summary>
        /// <remarks>Show reminders</remarks>
        private void InitDataGridToSend()
        {
            // Both tables come from the loaded _clsReminders, which does not exist in Settings
            // mode.
            dataTableToSend = _clsReminders.DtReminders;
            dataTableToSendDetail = _clsReminders.DtInvoices;

            // Grid columns are generated from the DataTable, and the column lookups below depend
            // on these exact column names.
            gridControlReminders.DataSource = dataTableToSend;

            GridView gridViewReminders = (GridView)gridControlReminders.MainView;

            // Every listed column is made read-only. Selected is not in the list, so it stays
            // editable, and SendMails reads that checkbox.
            gridViewReminders.Columns["ClientCode"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Language"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Company"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Name"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Name2"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Street"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Postcode"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["City"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Country"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Phone"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Fax"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Email"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["InvoicesTotal"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["InvoicesTotalExpired"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["MaxReminderNbr"].OptionsColumn.ReadOnly = true;
            gridViewReminders.Columns["Status"].OptionsColumn.ReadOnly = true;

            // Moves the Selected checkbox to the leftmost position.
            gridViewReminders.Columns["Selected"].VisibleIndex = 0;

            //Disable filter panel
            gridViewReminders.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            // Users can neither see nor build filters, so DataRowCount-style loops over the views
            // see every row.
            gridViewReminders.OptionsFilter.AllowFilterEditor = false;
        }

        /// <summary>
        /// Init gridcontrol history and GDPR
        /// </summary>
        private void InitHistory()
        {
            //Grid History
            InitDAL(_clsSettings.SettingsLocation + @"\PAReminderHistory.XML");
            // The order matters. InitDAL must set XpoDefault.DataLayer before xpCollectionHistory
            // loads. The history grid must be filled before InitDataGridGDPR copies its rows.
            // Masking then runs on that copy.
            InitDataGridHistory();
            InitDataGridGDPR();
            ApplyGDPRtoHistory();
        }

        /// <summary>
        /// Initialize Data Access Layer
        /// </summary>
        private void InitDAL(string strFilename)
        {
            // Disposes any existing default data layer before replacing it, so repeated calls do
            // not leave the previous connection open.
            if (XpoDefault.DataLayer != null) XpoDefault.DataLayer.Dispose();
            // DatabaseAndSchema lets XPO create the history file and its tables when they do not
            // exist yet.
            XpoDefault.DataLayer = XpoDefault.GetDataLayer(GetConnectionString(strFilename), AutoCreateOption.DatabaseAndSchema);
        }

        /// <summary>
        /// Get connectionstring for XpoProvider
        /// </summary>
        /// <returns>string: the connectionstring</returns>
        private string GetConnectionString(string strFilename)
        {
            // Builds an XPO XmlDataSet connection string. For example,
            // "C:\R\PAReminderHistory.XML" gives "XpoProvider=XmlDataSet;Data
            // Source=C:\R\PAReminderHistory.XML;Read Only=false".
            return "XpoProvider=XmlDataSet" + ";Data Source=" + strFilename + ";Read Only=false";
        }

        /// <summary>
        /// Initialize datagrid
        /// </summary>
        private void InitDataGridHistory()
        {
            // Loads every clsMailHistory object through the default session, which uses the data
            // layer set in InitDAL.
            xpCollectionHistory.Load();
            // This grid is hidden in the designer. It serves only as the source that
            // InitDataGridGDPR reads row by row.
            gridControlHistory.DataSource = xpCollectionHistory;

            GridView gridViewHistory = (GridView)gridControlHistory.MainView;

            gridViewHistory.Columns["Action"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["ActionDate"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["ClientCode"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Language"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Company"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Name"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Name2"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Street"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Postcode"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Email"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["InvoicesTotal"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["InvoicesTotalExpired"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["MaxReminderNbr"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["PDFFileName"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Status"].OptionsColumn.ReadOnly = true;

            // Oid is the XPO key. A VisibleIndex of -1 hides the column while keeping it readable
            // through GetRowCellValue.
            gridViewHistory.Columns["Oid"].OptionsColumn.ReadOnly = true;
            gridViewHistory.Columns["Oid"].VisibleIndex = -1;

            //Disable filter options
            gridViewHistory.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            gridViewHistory.OptionsFilter.AllowFilterEditor = false;
        }

        /// <summary>
        /// Initialize datagrid for GDPR hide data
        /// </summary>
        private void InitDataGridGDPR()
        {
            // A fresh DataSet and table are built on every call, so calling this again after a
            // send replaces the whole masked grid rather than appending to it.
            DataSet dsClone = new DataSet();

            // The table name XPHistory is the key used to fetch this table back out of dsClone
            // when binding.
            DataTable dt = new DataTable("XPHistory");

            dsClone.Clear();

            // Every column is typed string, so masked text and encrypted client codes fit no
            // matter what the original property types are.
            dt.Columns.Add("Oid", typeof(string));
            dt.Columns.Add("Action", typeof(string));
            dt.Columns.Add("ActionDate", typeof(string));
            dt.Columns.Add("Username", typeof(string));
            dt.Columns.Add("Machinename", typeof(string));
            dt.Columns.Add("EmailFrom", typeof(string));
            dt.Columns.Add("ClientCode", typeof(string));
            dt.Columns.Add("Language", typeof(string));
            dt.Columns.Add("Company", typeof(string));
            dt.Columns.Add("Name", typeof(string));
            dt.Columns.Add("Name2", typeof(string));
            dt.Columns.Add("Street", typeof(string));
            dt.Columns.Add("Postcode", typeof(string));
            dt.Columns.Add("City", typeof(string));
            dt.Columns.Add("Country", typeof(string));
            dt.Columns.Add("Email", typeof(string));
            dt.Columns.Add("InvoicesTotal", typeof(string));
            dt.Columns.Add("InvoicesTotalExpired", typeof(string));
            dt.Columns.Add("MaxReminderNbr", typeof(string));
            dt.Columns.Add("PDFFileName", typeof(string));
            dt.Columns.Add("Status", typeof(string));

            // Reads from the hidden history grid view. Each value is converted with ToString, so
            // the copy holds display strings, not the stored objects.
            for (int i = 0; i < gridViewHistory.DataRowCount; i++)
            {
                string myExpired;
                // When a record has no InvoicesTotalExpired, InvoicesTotal is copied into that
                // column. For example, a null expired total with InvoicesTotal 250 shows 250 in
                // both columns.
                if(gridViewHistory.GetRowCellValue(i, "InvoicesTotalExpired") != null)
                {
                    myExpired = gridViewHistory.GetRowCellValue(i, "InvoicesTotalExpired").ToString();
                }
                else
                {
                    myExpired = gridViewHistory.GetRowCellValue(i, "InvoicesTotal").ToString();
                }

                // The argument order must match the column order added above, because
                // DataRowCollection.Add assigns values by position.
                dt.Rows.Add(gridViewHistory.GetRowCellValue(i, "Oid").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Action").ToString(),
                            gridViewHistory.GetRowCellValue(i, "ActionDate").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Username").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Machinename").ToString(),
                            gridViewHistory.GetRowCellValue(i, "EmailFrom").ToString(),
                            gridViewHistory.GetRowCellValue(i, "ClientCode").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Language").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Company").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Name").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Name2").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Street").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Postcode").ToString(),
                            gridViewHistory.GetRowCellValue(i, "City").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Country").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Email").ToString(),
                            gridViewHistory.GetRowCellValue(i, "InvoicesTotal").ToString(),
                            myExpired,
                            gridViewHistory.GetRowCellValue(i, "MaxReminderNbr").ToString(),
                            gridViewHistory.GetRowCellValue(i, "PDFFileName").ToString(),
                            gridViewHistory.GetRowCellValue(i, "Status").ToString()
                            );
            }

            dsClone.Tables.Add(dt);

            // Binds the copied table, not the XPO collection, so nothing edited or masked here
            // reaches the history file.
            gridControlGDPR.DataSource = dsClone.Tables["XPHistory"];

            GridView gridViewGDPR = (GridView)gridControlGDPR.MainView;

            // The copy is shown read-only with its filter UI off, matching the hidden history
            // grid.
            gridViewGDPR.Columns["Action"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["ActionDate"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["ClientCode"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Language"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Company"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Name"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Name2"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Street"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Postcode"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Email"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["InvoicesTotal"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["InvoicesTotalExpired"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["MaxReminderNbr"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["PDFFileName"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Status"].OptionsColumn.ReadOnly = true;

            gridViewGDPR.Columns["Oid"].OptionsColumn.ReadOnly = true;
            gridViewGDPR.Columns["Oid"].VisibleIndex = -1;

            //Disable filter options
            gridViewGDPR.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never;
            gridViewGDPR.OptionsFilter.AllowFilterEditor = false;
        }

        /// <summary>
        /// Apply GDPR settings to history grid
        /// </summary>
        private void ApplyGDPRtoHistory()
        {
            //GDPR prepare the history datagrid for selected items
            clsGDPR gdpr = new clsGDPR();
            // The GDPR client list lives next to the other XML files, in PAReminderGDPR.XML.
            gdpr.ReadXML(_clsSettings.SettingsLocation + @"\PAReminderGDPR.XML");
            // Matching uses ArrayList.Contains against the cell's string form, so an entry only
            // matches if it equals that string exactly.
            System.Collections.ArrayList al = gdpr.GDPRClientsList;

            // Walks the rows of the copied table bound in InitDataGridGDPR, so this must run after
            // it.
            for (int i = 0; i < gridViewGDPR.DataRowCount; i++)
            {
                if (al.Contains((gridViewGDPR.GetRowCellValue(i, "ClientCode")).ToString()))
                {
                    //Encrypt client codes that are not purely numeric
                    string myClientCode = (gridViewGDPR.GetRowCellValue(i, "ClientCode")).ToString();
                    // All returns true for an empty string, so an empty client code is never
                    // passed to Encrypt.
                    if (!myClientCode.All(char.IsDigit))
                    {
                        // SetRowCellValue changes only the in-memory string table. The stored
                        // history keeps the real client code.
                        gridViewGDPR.SetRowCellValue(i, "ClientCode", gdpr.Encrypt((gridViewGDPR.GetRowCellValue(i, "ClientCode")).ToString()));
                    }

                    gridViewGDPR.SetRowCellValue(i, "Company", "XXXXX");
                    gridViewGDPR.SetRowCellValue(i, "Name", "XXXXX");
                    gridViewGDPR.SetRowCellValue(i, "Name2", "XXXXX");
                    gridViewGDPR.SetRowCellValue(i, "Street", "XXXXX");
                    gridViewGDPR.SetRowCellValue(i, "Postcode", "XXXXX");
                    gridViewGDPR.SetRowCellValue(i, "Email", "XXXXX");
                    // The Report button on the History tab builds its path from this column, so a
                    // masked row points at a file named XXXXX and shows "PDF not found".
                    gridViewGDPR.SetRowCellValue(i, "PDFFileName", "XXXXX");
                }
            }
        }

        /// <summary>
        /// Send emails to clients with unpaid invoices
        /// </summary>
        private void SendMails()
        {
            string strMailFrom = string.Empty;
            string strOutGoingServerName = string.Empty;
            // Defaults such as port 25 only survive if GetSettings leaves the ref arguments
            // unchanged.
            int intServerPort = 25;
            string strMailUserName = string.Empty;
            string strMailPassword = string.Empty;
            bool blnUseSSL = false;
            string strCurrentPDF = string.Empty;

            //Main instance
            clsEasyMail ml = new clsEasyMail();
            // Fills all six mail settings through ref parameters.
            _clsSettings.GetSettings(ref strMailFrom, ref strOutGoingServerName, ref intServerPort, ref strMailUserName, ref strMailPassword, ref blnUseSSL);

            //Init Mailtexts
            if (strMailFrom.Length == 0 || strOutGoingServerName.Length == 0 || strMailUserName.Length == 0 || strMailPassword.Length == 0 )
            {
                // The warning is shown only for NL, FR and EN. Any other language, including DE,
                // returns silently.
                switch (_strPALanguage)
                {
                    case "NL":
                        MessageBox.Show("Gelieve eerst de mailserver in te stellen.", "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    case "FR":
                        MessageBox.Show("Veuiller configurer le mail.", "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    case "EN":
                        MessageBox.Show("Please configure the mail first.", "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break; 
                    default: 
                        break;
                }
                // Nothing is sent and no row status changes while any of the four settings is
                // empty.
                return;
            }

            System.IO.FileInfo fi = new System.IO.FileInfo(_strRemindersXML);

            //Init reminder texts
            _clsReminderTexts = new clsReminderTexts();
            // Reads the texts file again on each send, replacing the instance loaded by the
            // constructor.
            _clsReminderTexts.ReadXML(fi.DirectoryName + @"\" + @"PAReminderTexts.XML");
            _clsReminderTexts.InitDataTables();

            //Init mailtexts
            clsMailTexts clMailTexts = new clsMailTexts();
            // CreateDefaultXML is called on the same path right before ReadXML.
            clMailTexts.CreateDefaultXML(fi.DirectoryName + @"\" + @"PAReminderMailTexts.xml");
            clMailTexts.ReadXML(fi.DirectoryName + @"\" + @"PAReminderMailTexts.xml");
            
            // Only rows whose Selected checkbox is ticked are processed. The loop runs on the UI
            // thread.
            foreach (DataRow myrow in _clsReminders.DtReminders.Rows)
            {
                if ((bool)myrow["Selected"])
                {
                    myrow.BeginEdit();
                    // Status updates land in the table that is bound to the visible grid.
                    myrow["Status"] = "Creating PDF...";
                    myrow.EndEdit();

                    // DoEvents lets the grid repaint the new status during the long loop. It also
                    // processes user input before the loop goes on.
                    System.Windows.Forms.Application.DoEvents();
                    string myLang = myrow["Language"].ToString();

                    //get the right Reminder number to find the right reminder text from the xml
                    //Find the defined reminder nbr. if there are zero take the highest lower number defined.
                    string myReminderNbrToUse;
                    // The filter compares ReminderNbr as a quoted string. For example,
                    // MaxReminderNbr 3 with Language NL becomes "ReminderNbr = '3' AND Language =
                    // 'NL'".
                    if (_clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myrow["MaxReminderNbr"] + "' AND Language = '" + myrow["Language"] + "'").Count() > 0)
                    {
                        myReminderNbrToUse = myrow["MaxReminderNbr"].ToString();
                    }
                    else
                    {
                        // Falls back to the highest ReminderNbr below MaxReminderNbr defined for the
                        // language, compared as numbers. With MaxReminderNbr 3, texts for 1 and 2
                        // give 2, and texts for 1 and 5 give 1. With no lower text for the language
                        // the result is null, and the check below fails.
                        myReminderNbrToUse = _clsReminderTexts.DtRemindersTexts.Select("Language = '" + myrow["Language"] + "' AND Convert(ReminderNbr, 'System.Int32') < " + myrow["MaxReminderNbr"]).OrderBy(dr => Convert.ToInt32(dr["ReminderNbr"])).Select(dr => (string)dr["ReminderNbr"]).LastOrDefault();
                    };

                    // Checked again because the fallback is null when the language has no lower
                    // text. Such rows get a status message but no PDF, no mail and no history
                    // entry.
                    if (_clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myReminderNbrToUse + "' AND Language = '" + myrow["Language"] + "'").Count() > 0)
                    {
                        // Select on the row's own ClientCode returns at least this row, plus any
                        // other reminder rows for the same client.
                        DataTable myFilteredDtReminders = _clsReminders.DtReminders.Select("ClientCode = '" + myrow["ClientCode"] + "'").CopyToDataTable();
                        DataTable myFilteredDtInvoices = _clsReminders.DtInvoices.Select("ClientCode = '" + myrow["ClientCode"] + "'").CopyToDataTable();
                        DataTable myFilteredDtRemindersTexts = _clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myReminderNbrToUse + "' AND Language = '" + myrow["Language"] + "'").CopyToDataTable();
                        // All company rows are copied unfiltered into each report.
                        DataTable myFilteredDtCompany = _clsReminders.DtCompany.Select().CopyToDataTable();

                        frmReport myFrmReport = new frmReport();
                        myFrmReport.DtCompany = myFilteredDtCompany;
                        myFrmReport.DtReminders = myFilteredDtReminders;
                        myFrmReport.DtInvoices = myFilteredDtInvoices;
                        myFrmReport.DtReminderTexts = myFilteredDtRemindersTexts;
                        // The attachment and history steps later expect the PDF under the PDF
                        // subfolder of this same folder, because SettingsLocation and
                        // fi.DirectoryName are the same directory.
                        myFrmReport.SettingsLocation = _clsSettings.SettingsLocation;

                        //Create unique PDF filename
                        strCurrentPDF = myrow["ClientCode"].ToString() + "_" + DateTime.UtcNow.Ticks.ToString() + ".pdf";
                        // The file name joins the client code and the current UTC tick count, e.g.
                        // "C001_<ticks>.pdf", so repeated sends to one client get separate files.
                        myFrmReport.CreatePDF(strCurrentPDF);

                        myrow.BeginEdit();
                        myrow["Status"] = "Sending...";
                        myrow.EndEdit();

                        System.Windows.Forms.Application.DoEvents();

                        // ml is reused for every row, so earlier attachments must be cleared
                        // before adding this row's PDF.
                        ml.AttachmentList.Clear();
                        ml.AttachmentList.Add(fi.DirectoryName + @"\" + @"PDF" + @"\" + strCurrentPDF);
                        ml.ToEmail = myrow["Email"].ToString();
                        // Both the sender address and the sender name come from the MailFrom
                        // setting.
                        ml.FromEmail = strMailFrom;
                        ml.FromName = strMailFrom;
                        ml.OutGoingServerName = strOutGoingServerName;
                        ml.ServerPort = intServerPort;
                        ml.UseSSL = blnUseSSL;
                        ml.UserName = strMailUserName;
                        ml.Password = strMailPassword;
                        // The body is sent as plain text.
                        ml.UseHTML = false;

                        // For any language other than the four cases, Subject and Body are not
                        // assigned here, so ml keeps whatever values it already held.
                        switch (myLang)
                        {
                            case "NL":
                                ml.Subject = clMailTexts.StMailTextSubjectNL;
                                // The stored text marks line breaks with "¿", which becomes
                                // Environment.NewLine here.
                                ml.Body = clMailTexts.StMailTextMessageNL.Replace("¿", Environment.NewLine);
                                break;
                            case "FR":
                                ml.Subject = clMailTexts.StMailTextSubjectFR;
                                ml.Body = clMailTexts.StMailTextMessageFR.Replace("¿", Environment.NewLine);
                                break;
                            case "EN":
                                ml.Subject = clMailTexts.StMailTextSubjectEN;
                                ml.Body = clMailTexts.StMailTextMessageEN.Replace("¿", Environment.NewLine);
                                break;
                            case "DE":
                                ml.Subject = clMailTexts.StMailTextSubjectDE;
                                ml.Body = clMailTexts.StMailTextMessageDE.Replace("¿", Environment.NewLine);
                                break;
                        }

                        ml.Send();

                        myrow.BeginEdit();
                        // ErrorMessage is read after Send. Any non-empty text counts as a failure
                        // and shows a message box for that row.
                        if (ml.ErrorMessage.Length > 0)
                        {
                            MessageBox.Show(ml.ErrorMessage, 
                                            "CalleTix", 
                                            MessageBoxButtons.OK, 
                                            MessageBoxIcon.Error);
                            myrow["Status"] = "Error";
                        }
                        else
                        {
                            myrow["Status"] = "Sent";
                        }
                        myrow.EndEdit();

                        System.Windows.Forms.Application.DoEvents();

                        // The history entry is written whether the row ended as Sent or Error, and
                        // it records that status.
                        AddMailToHistory(myrow, strMailFrom, strCurrentPDF);
                    }
                    else
                    {
                        //Record to datarow
                        myrow.BeginEdit();
                        // The message names MaxReminderNbr, not the fallback number that was
                        // looked up.
                        myrow["Status"] = "There is no reminder text for nbr: " + myrow["MaxReminderNbr"] + " in the language: " + myrow["Language"];
                        myrow.EndEdit();

                        System.Windows.Forms.Application.DoEvents();
                    }
                }
            }
        }

        /// <summary>
        /// Show Settings dialog
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void simpleButtonSettings_Click(object sender, EventArgs e)
        {
            // The settings dialog gets the folder of the reminders XML and works in Settings mode
            // too.
            frmSettings frmSettings = new frmSettings();
            System.IO.FileInfo fi = new System.IO.FileInfo(_strRemindersXML);
            frmSettings.SettingsLocation = fi.DirectoryName;
            fi = null;
            frmSettings.ShowDialog();
        }

        /// <summary>
        /// Close form
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void simpleButtonClose_Click(object sender, EventArgs e)
        {
            // Application.Exit closes all forms and ends the message loop.
            Application.Exit();
        }

        /// <summary>
        /// Event handler for simplebuttonsend click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void simpleButtonSend_Click(object sender, EventArgs e)
        {
            // New history objects appear in the hidden grid through xpCollectionHistory.
            // Rebuilding the copy and masking again then shows them in the GDPR grid.
            SendMails();
            InitDataGridGDPR();
            ApplyGDPRtoHistory();
        }

        private void simpleButton1_Click(object sender, EventArgs e)
        {
            MessageBox.Show(gridViewReminders.GetFocusedRowCellValue("ClientCode").ToString());
        }

        /// <summary>
        /// Event handler for simplebuttonsreport click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <remarks>Show report with right format</remarks>
        private void simpleButtonReport_Click(object sender, EventArgs e)
        {
            // Index 0 is the Reminders tab and index 1 is the History tab.
            if (xtraTabControl1.SelectedTabPageIndex == 0) //First tab, show the report based on the list
            {
                // Uses the client of the focused reminder row, whether or not it is selected.
                string myClientCode = gridViewReminders.GetFocusedRowCellValue("ClientCode").ToString();
                DataTable myFilteredDtReminders = _clsReminders.DtReminders.Select("ClientCode = '" + myClientCode + "'").CopyToDataTable();
                DataTable myFilteredDtInvoices = _clsReminders.DtInvoices.Select("ClientCode = '" + myClientCode + "'").CopyToDataTable();
                DataTable myFilteredDtCompany = _clsReminders.DtCompany.Select().CopyToDataTable();

                // The language and reminder number come from the client's first reminder row.
                string myLang = myFilteredDtReminders.Rows[0]["Language"].ToString();

                //get the right Reminder number to find the right reminder text from the xml
                //Find the defined reminder nbr. if there are zero take the highest lower number defined.
                string myReminderNbrToUse;
                // Same text lookup and fallback as in SendMails, but here the result is shown as a
                // preview instead of being written to a PDF.
                if (_clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myFilteredDtReminders.Rows[0]["MaxReminderNbr"] + "' AND Language = '" + myLang + "'").Count() > 0)
                {
                    myReminderNbrToUse = myFilteredDtReminders.Rows[0]["MaxReminderNbr"].ToString();
                }
                else
                {
                    myReminderNbrToUse = _clsReminderTexts.DtRemindersTexts.Select("Language = '" + myFilteredDtReminders.Rows[0]["Language"] + "' AND Convert(ReminderNbr, 'System.Int32') < " + myFilteredDtReminders.Rows[0]["MaxReminderNbr"]).OrderBy(dr => Convert.ToInt32(dr["ReminderNbr"])).Select(dr => (string)dr["ReminderNbr"]).LastOrDefault();
                };

                if (_clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myReminderNbrToUse + "' AND Language = '" + myFilteredDtReminders.Rows[0]["Language"] + "'").Count() > 0)
                {
                    DataTable myFilteredDtRemindersTexts = _clsReminderTexts.DtRemindersTexts.Select("ReminderNbr = '" + myReminderNbrToUse + "' AND Language = '" + myFilteredDtReminders.Rows[0]["Language"] + "'").CopyToDataTable();

                    frmReport myfrmReport = new frmReport();
                    myfrmReport.DtCompany = myFilteredDtCompany;
                    myfrmReport.DtReminders = myFilteredDtReminders;
                    myfrmReport.DtInvoices = myFilteredDtInvoices;
                    myfrmReport.DtReminderTexts = myFilteredDtRemindersTexts;
                    myfrmReport.ShowDialog();
                }
                else
                {
                    MessageBox.Show("There is no reminder text for nbr: " + myFilteredDtReminders.Rows[0]["MaxReminderNbr"] + " in the language: " + myFilteredDtReminders.Rows[0]["Language"],
                                      "CalleTix", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else //Second tab, show the stored report from the specified pdf filename
            {
                // On the History tab the file name comes from the focused row of the GDPR grid and
                // is looked for in the PDF subfolder.
                string myPDFfile = _clsSettings.SettingsLocation + @"\" + @"PDF" + @"\" + gridViewGDPR.GetFocusedRowCellValue("PDFFileName").ToString();
                if (System.IO.File.Exists(myPDFfile))
                {
                    // Opens the PDF with the application associated with its file type.
                    System.Diagnostics.Process.Start(myPDFfile);
                }
                else
                {
                    MessageBox.Show("PDF not found");
                } 
            }
        }

        /// <summary>
        /// Event handler for simpleButtonReminderTexts click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <remarks>Show form for reminder texts</remarks>
        private void simpleButtonReminderTexts_Click(object sender, EventArgs e)
        {
            // Passes the texts table held by _clsReminderTexts. InitReminderTextsGrid must run
            // after that property is set and before ShowDialog.
            frmReminderTexts frmReminderTexts = new frmReminderTexts();
            frmReminderTexts.DataTableReminderTexts = _clsReminderTexts.DtRemindersTexts;
            frmReminderTexts.InitReminderTextsGrid();
            frmReminderTexts.ShowDialog();
        }

        /// <summary>
        /// Add the outgoing mail to the mail history file (XML)
        /// </summary>
        /// <param name="dtRow"></param>
        /// <param name="strMailFrom"></param>
        /// <param name="strCurrentPDF"></param>
        private void AddMailToHistory(DataRow dtRow, string strMailFrom, string strCurrentPDF)
        {
            //Get current username (and domain).
            //https://msdn.microsoft.com/en-us/library/system.security.principal.windowsidentity.getcurrent(v=vs.110).aspx
            string myUsername = WindowsIdentity.GetCurrent().Name;
            // The user and machine names are stored with each history record.
            string myMachinename = System.Environment.MachineName;
            string myPDF = string.Empty;
            myPDF = Convert.ToBase64String(System.IO.File.ReadAllBytes(_clsSettings.SettingsLocation + @"\" + @"PDF" + @"\" + strCurrentPDF));

            // Created on the default session, which writes through the XmlDataSet layer set up in
            // InitDAL.
            clsMailHistory mh = new clsMailHistory();
            mh.Action = "Mail";
            // Stored as a string in the current culture's local date and time format.
            mh.ActionDate = DateTime.Now.ToString();
            mh.Username = myUsername;
            mh.Machinename = myMachinename;
            mh.EmailFrom = strMailFrom;
            mh.ClientCode = dtRow["ClientCode"].ToString();
            mh.Language = dtRow["Language"].ToString();
            mh.Company = dtRow["Company"].ToString();
            mh.Name = dtRow["Name"].ToString();
            mh.Name2 = dtRow["Name2"].ToString();
            mh.Street = dtRow["Street"].ToString();
            mh.Postcode = dtRow["Postcode"].ToString();
            mh.City = dtRow["City"].ToString();
            mh.Country = dtRow["Country"].ToString();
            mh.Email = dtRow["Email"].ToString();
            mh.InvoicesTotal = dtRow["InvoicesTotal"].ToString();
            mh.InvoicesTotalExpired = dtRow["InvoicesTotalExpired"].ToString();
            mh.MaxReminderNbr = dtRow["MaxReminderNbr"].ToString();
            mh.PDFFileName = strCurrentPDF;
            // By this point the status is either "Sent" or "Error".
            mh.Status = dtRow["Status"].ToString();

            // Adding the object to the bound collection makes it show up in the hidden history
            // grid. Save then writes it to the history file.
            xpCollectionHistory.Add(mh);
            mh.Save();
        }

        /// <summary>
        /// Show the send button only on the reminders tab
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void xtraTabControl1_Click(object sender, EventArgs e)
        {
            // Recomputed on each tab control click. Send shows only on the Reminders tab, and
            // never in Settings mode.
            simpleButtonSend.Visible = (xtraTabControl1.SelectedTabPageIndex == 0 && _blnSettings == false);
        }

        /// <summary>
        /// Show form for mail texts with language xml
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void simpleButtonMailTexts_Click(object sender, EventArgs e)
        {
            // WorkingFolder must be set before InitMailTexts, which prepares the dialog before it
            // is shown.
            frmMailTexts frmMailTexts = new frmMailTexts();
            frmMailTexts.WorkingFolder = this._strWorkingFolder;
            frmMailTexts.InitMailTexts();
            frmMailTexts.ShowDialog();
        }

    }
}
