/*
 * Provides the export dialog: the user picks a topic, a target XML file, a .df1 data file and
 * optional credentials, then Export writes the XML through ClsTordeDorService. Export re-validates
 * the inputs as mandatory, checks for the OMNIS ODBC driver, writes a DSN file next to the
 * executable and runs CreateXmlFile. The service reports progress through two events that size and
 * advance the progress bar. When built with autoProcess, the inputs arrive through the constructor
 * and are locked, and the form closes once the export ends.
 */
using System;
using System.Data.Odbc;
using System.IO;
using DevExpress.XtraEditors.DXErrorProvider;
using System.Windows.Forms;

namespace SELBENOR.TordeDorTool
{
    public class FormExport : Form
    {
        /// <summary>
        /// Set only by the constructor; it decides whether inputs are locked and whether Export
        /// closes the form.
        /// </summary>
        bool processAuto = false;
        DevExpress.XtraEditors.SimpleButton simpleButtonExport;
        DevExpress.XtraEditors.ButtonEdit buttonEditDatafileLocation;
        DevExpress.XtraEditors.LabelControl labelControlDataFile;
        DevExpress.XtraEditors.LookUpEdit lookUpEditAvailableExportTopics;
        DevExpress.XtraEditors.LabelControl labelControlExportTopic;
        DevExpress.XtraEditors.LabelControl labelControlUserName;
        DevExpress.XtraEditors.TextEdit textEditUsername;
        DevExpress.XtraEditors.LabelControl labelControlPassword;
        DevExpress.XtraEditors.TextEdit textEditPassword;
        DevExpress.XtraEditors.GroupControl groupControlDatafile;
        DevExpress.XtraEditors.ProgressBarControl progressBarControl;
        System.Windows.Forms.OpenFileDialog openFileDialog;
        DevExpress.XtraEditors.LabelControl labelControlExportFilePath;
        DevExpress.XtraEditors.ButtonEdit buttonEditExportFile;
        System.Windows.Forms.SaveFileDialog saveFileDialog;
        DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider dxValidationProvider;


        public FormExport() :
            this(false ,0, string.Empty,  string.Empty, string.Empty, string.Empty)
        {
        }

        /// <summary>
        /// topic is applied only when autoProcess is true. The paths and credentials fill the
        /// fields in both modes.
        /// </summary>
        public FormExport(bool autoProcess ,int topic, string exportFilePath, string dataFilePath, string userName, string password)
        {
            InitializeComponent();

            // Topics are listed by Name and selected by ID, so EditValue holds the topic's integer
            // ID.
            lookUpEditAvailableExportTopics.Properties.DataSource = ClsTordeDorService.AvailableTopics(Application.StartupPath);
            lookUpEditAvailableExportTopics.Properties.DisplayMember = "Name";
            lookUpEditAvailableExportTopics.Properties.ValueMember = "ID";
            lookUpEditAvailableExportTopics.Properties.NullText = string.Empty;

            progressBarControl.Visible = false;

            // Information-level rules only mark empty fields when the form opens; they do not
            // block anything.
            AddFormValidationRules(true);
            dxValidationProvider.Validate();

            processAuto = autoProcess;
            buttonEditExportFile.Text = exportFilePath;
            buttonEditDatafileLocation.Text = dataFilePath;
            textEditUsername.Text = userName;
            textEditPassword.Text = password;

            if (processAuto)
            {
                // The value must match an ID in the topic list for the lookup to show a selection.
                lookUpEditAvailableExportTopics.EditValue = topic;
                groupControlDatafile.Enabled = false;
                lookUpEditAvailableExportTopics.Enabled = false;
                buttonEditExportFile.Enabled = false;
            }
        }

        private void simpleButtonExport_Click(object sender, EventArgs e)
        {
            Export();
        }

        private void FormExport_Shown(object sender, EventArgs e)
        {
        }

        private void buttonEditDatafileLocation_Click(object sender, EventArgs e)
        {
            openFileDialog.Filter = "TordeDor Studio (*.df1)|*.df1";
            if (openFileDialog.ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                buttonEditDatafileLocation.Text = openFileDialog.FileName;
        }

        private void buttonEditExportFile_Click(object sender, EventArgs e)
        {
            saveFileDialog.Filter = "XML File|*.xml";
            if (saveFileDialog.ShowDialog(this) == DialogResult.OK)
                buttonEditExportFile.Text = saveFileDialog.FileName;
        }

        private void Export()
        {
            // Rules are rebuilt as Critical here so that Validate returns false while any
            // mandatory field is blank. This also re-evaluates the username and password pairing
            // against their current text.
            AddFormValidationRules(false);
            if (!dxValidationProvider.Validate())
                return;

            if (!ClsTordeDorService.IsOmnisOdbcDriverInstalled())
            {
                MessageBox.Show(this,"OMNIS ODBC Driver not installed!",
                    "Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
                return;
            }

            // The DSN file is always written to the executable's folder and is passed on to the
            // service as its connection file.
            string omnisConnectionFileName = Application.StartupPath + @"\" + "OmnisConnection.dsn";
            if (!ClsTordeDorService.IsOmnisConnectionCreated(omnisConnectionFileName,
                buttonEditDatafileLocation.Text,
                textEditUsername.Text,
                textEditPassword.Text))
            {
                MessageBox.Show(this, "Failed to create OMNIS Connection!"
                    , "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            ClsTordeDorService tordeDorStudioService = new ClsTordeDorService(Application.StartupPath , omnisConnectionFileName);
            // Both handlers are attached before CreateXmlFile runs, so the step count and every
            // step reach the progress bar.
            tordeDorStudioService.OnIncreaseStep += new ClsTordeDorService.IncreaseStep(_tordeDorStudioService_OnIncreaseStep);
            tordeDorStudioService.OnPerformStep += new ClsTordeDorService.PerformStep(_tordeDorStudioService_OnPerformStep);

            // The cast relies on validation having ensured the topic lookup is not blank.
            tordeDorStudioService.CreateXmlFile((int)lookUpEditAvailableExportTopics.EditValue, buttonEditExportFile.Text);
            
            progressBarControl.Visible = false;
            if (processAuto)
                Close();
        }

        void _tordeDorStudioService_OnPerformStep()
        {
            // Update repaints the bar at once, because the export runs inside the click handler
            // and the message loop waits until it returns.
            progressBarControl.PerformStep();
            progressBarControl.Update();
        }

        void _tordeDorStudioService_OnIncreaseStep(int nSteps)
        {
            // The bar is shown here and hidden again by Export once CreateXmlFile returns. With
            // PercentView on and Maximum = nSteps, each step adds 1, so with nSteps = 40 ten steps
            // show 25%.
            progressBarControl.Visible = true;
            this.Update();
            progressBarControl.Position = 0;
            progressBarControl.Properties.Step = 1;
            progressBarControl.Properties.PercentView = true;
            progressBarControl.Properties.Minimum = 0;
            progressBarControl.Properties.Maximum = nSteps;
        }
        
        /// <summary>
        /// forInfo selects Information severity, which only marks fields, or Critical severity,
        /// which makes Validate fail on blank fields. Each call disposes and replaces the provider,
        /// so rules and marks from earlier calls are dropped.
        /// </summary>
        private void AddFormValidationRules(bool forInfo)
        {
            dxValidationProvider?.Dispose();
            dxValidationProvider = new DXValidationProvider();
            dxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Manual;

            // One rule instance is shared by all the fields it is set on, so its severity applies
            // to each of them.
            ConditionValidationRule notEmptyRule = new ConditionValidationRule();
            notEmptyRule.ConditionOperator = ConditionOperator.IsNotBlank;

            if (forInfo)
                notEmptyRule.ErrorType = ErrorType.Information;
            else
                notEmptyRule.ErrorType = ErrorType.Critical;

            notEmptyRule.ErrorText = "Mandatory!";

            dxValidationProvider.SetValidationRule(buttonEditExportFile, notEmptyRule);
            dxValidationProvider.SetValidationRule(lookUpEditAvailableExportTopics, notEmptyRule);
            dxValidationProvider.SetValidationRule(buttonEditDatafileLocation, notEmptyRule);

            // Credentials are all-or-nothing: if either field has text, both become mandatory. For
            // example a username with an empty password fails the Critical check in Export.
            if (!string.IsNullOrEmpty(textEditUsername.Text) ||
                !string.IsNullOrEmpty(textEditPassword.Text))
            {
                dxValidationProvider.SetValidationRule(textEditPassword, notEmptyRule);
                dxValidationProvider.SetValidationRule(textEditUsername, notEmptyRule);
            }
        }

        #region Code Generated by Windows Forms Designer

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the container the designer code fills; components created outside it are
            // not covered by this call.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExport));
            this.simpleButtonExport = new DevExpress.XtraEditors.SimpleButton();
            this.buttonEditDatafileLocation = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControlDataFile = new DevExpress.XtraEditors.LabelControl();
            this.lookUpEditAvailableExportTopics = new DevExpress.XtraEditors.LookUpEdit();
            this.labelControlExportTopic = new DevExpress.XtraEditors.LabelControl();
            this.labelControlUserName = new DevExpress.XtraEditors.LabelControl();
            this.textEditUsername = new DevExpress.XtraEditors.TextEdit();
            this.labelControlPassword = new DevExpress.XtraEditors.LabelControl();
            this.textEditPassword = new DevExpress.XtraEditors.TextEdit();
            this.groupControlDatafile = new DevExpress.XtraEditors.GroupControl();
            this.progressBarControl = new DevExpress.XtraEditors.ProgressBarControl();
            this.openFileDialog = new System.Windows.Forms.OpenFileDialog();
            this.labelControlExportFilePath = new DevExpress.XtraEditors.LabelControl();
            this.buttonEditExportFile = new DevExpress.XtraEditors.ButtonEdit();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.dxValidationProvider = new DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider(this.components);

            ((System.ComponentModel.ISupportInitialize)(this.buttonEditDatafileLocation.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditAvailableExportTopics.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditUsername.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditPassword.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlDatafile)).BeginInit();
            this.groupControlDatafile.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.progressBarControl.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonEditExportFile.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dxValidationProvider)).BeginInit();
            this.SuspendLayout();
            this.simpleButtonExport.Anchor = System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right;
            this.simpleButtonExport.Location = new System.Drawing.Point(450, 167);
            this.simpleButtonExport.Name = "simpleButtonExport";
            this.simpleButtonExport.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonExport.TabIndex = 6;
            this.simpleButtonExport.Text = "Export";
            this.simpleButtonExport.Click += new System.EventHandler(this.simpleButtonExport_Click);
            this.buttonEditDatafileLocation.Location = new System.Drawing.Point(117, 23);
            this.buttonEditDatafileLocation.Name = "buttonEditDatafileLocation";
            this.buttonEditDatafileLocation.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.buttonEditDatafileLocation.Size = new System.Drawing.Size(408, 20);
            this.buttonEditDatafileLocation.TabIndex = 1;
            this.buttonEditDatafileLocation.Click += new System.EventHandler(this.buttonEditDatafileLocation_Click);
            this.labelControlDataFile.Location = new System.Drawing.Point(6, 26);
            this.labelControlDataFile.Name = "labelControlDataFile";
            this.labelControlDataFile.Size = new System.Drawing.Size(74, 13);
            this.labelControlDataFile.TabIndex = 0;
            this.labelControlDataFile.Text = "Datafile (*.df1)";
            this.lookUpEditAvailableExportTopics.Location = new System.Drawing.Point(117, 3);
            this.lookUpEditAvailableExportTopics.Name = "lookUpEditAvailableExportTopics";
            this.lookUpEditAvailableExportTopics.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.lookUpEditAvailableExportTopics.Size = new System.Drawing.Size(408, 20);
            this.lookUpEditAvailableExportTopics.TabIndex = 1;
            this.labelControlExportTopic.Location = new System.Drawing.Point(6, 6);
            this.labelControlExportTopic.Name = "labelControlExportTopic";
            this.labelControlExportTopic.Size = new System.Drawing.Size(25, 13);
            this.labelControlExportTopic.TabIndex = 0;
            this.labelControlExportTopic.Text = "Topic";
            this.labelControlUserName.Location = new System.Drawing.Point(6, 52);
            this.labelControlUserName.Name = "labelControlUserName";
            this.labelControlUserName.Size = new System.Drawing.Size(48, 13);
            this.labelControlUserName.TabIndex = 2;
            this.labelControlUserName.Text = "Username";
            this.textEditUsername.Location = new System.Drawing.Point(117, 49);
            this.textEditUsername.Name = "textEditUsername";
            this.textEditUsername.Size = new System.Drawing.Size(193, 20);
            this.textEditUsername.TabIndex = 3;
            this.labelControlPassword.Location = new System.Drawing.Point(6, 78);
            this.labelControlPassword.Name = "labelControlPassword";
            this.labelControlPassword.Size = new System.Drawing.Size(46, 13);
            this.labelControlPassword.TabIndex = 4;
            this.labelControlPassword.Text = "Password";
            this.textEditPassword.Location = new System.Drawing.Point(117, 75);
            this.textEditPassword.Name = "textEditPassword";
            this.textEditPassword.Properties.PasswordChar = '*';
            this.textEditPassword.Size = new System.Drawing.Size(193, 20);
            this.textEditPassword.TabIndex = 5;
            this.groupControlDatafile.Controls.Add(this.buttonEditDatafileLocation);
            this.groupControlDatafile.Controls.Add(this.textEditPassword);
            this.groupControlDatafile.Controls.Add(this.labelControlDataFile);
            this.groupControlDatafile.Controls.Add(this.labelControlPassword);
            this.groupControlDatafile.Controls.Add(this.labelControlUserName);
            this.groupControlDatafile.Controls.Add(this.textEditUsername);
            this.groupControlDatafile.Location = new System.Drawing.Point(0, 60);
            this.groupControlDatafile.Name = "groupControlDatafile";
            this.groupControlDatafile.Size = new System.Drawing.Size(530, 101);
            this.groupControlDatafile.TabIndex = 4;
            this.groupControlDatafile.Text = "TordeDor Datafile";
            this.progressBarControl.Location = new System.Drawing.Point(2, 170);
            this.progressBarControl.Name = "progressBarControl";
            this.progressBarControl.Size = new System.Drawing.Size(444, 18);
            this.progressBarControl.TabIndex = 5;

            this.labelControlExportFilePath.Location = new System.Drawing.Point(6, 32);
            this.labelControlExportFilePath.Name = "labelControlExportFilePath";
            this.labelControlExportFilePath.Size = new System.Drawing.Size(49, 13);
            this.labelControlExportFilePath.TabIndex = 2;
            this.labelControlExportFilePath.Text = "Export file";
            this.buttonEditExportFile.Location = new System.Drawing.Point(117, 29);
            this.buttonEditExportFile.Name = "buttonEditExportFile";
            this.buttonEditExportFile.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.buttonEditExportFile.Size = new System.Drawing.Size(408, 20);
            this.buttonEditExportFile.TabIndex = 3;
            this.buttonEditExportFile.Click += new System.EventHandler(this.buttonEditExportFile_Click);
            this.dxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Manual;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(531, 196);
            this.Controls.Add(this.buttonEditExportFile);
            this.Controls.Add(this.labelControlExportFilePath);
            this.Controls.Add(this.progressBarControl);
            this.Controls.Add(this.groupControlDatafile);
            this.Controls.Add(this.labelControlExportTopic);
            this.Controls.Add(this.lookUpEditAvailableExportTopics);
            this.Controls.Add(this.simpleButtonExport);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormExport";
            this.Text = "Export";
            this.Shown += new System.EventHandler(this.FormExport_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.buttonEditDatafileLocation.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lookUpEditAvailableExportTopics.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditUsername.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditPassword.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControlDatafile)).EndInit();
            this.groupControlDatafile.ResumeLayout(false);
            this.groupControlDatafile.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.progressBarControl.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.buttonEditExportFile.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dxValidationProvider)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #endregion
    }
}
