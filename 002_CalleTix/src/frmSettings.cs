/*
 * Loads the mail server settings from the clsSettingsXML store into the form's editors when the
 * form loads, and writes them back when the user saves. Saving runs only after the save handler's
 * checks pass. A second group sends a one-off test message through clsEasyMail, combining the
 * recipient fields with the server settings currently in the editors. SettingsLocation must be set
 * before the form loads, because the Load handler passes it to the store right away.
 */
namespace CalleTix
{
	using System;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;

	public class frmSettings : Form
	{
		/// <summary>
		/// Backing field for SettingsLocation. Code can reach the path through either the field or
		/// the property, and both hold the same value.
		/// </summary>
		public string gSettingsLocation;
		private IContainer components = null;
		private GroupBox grpMailTest;
		private Label lblMailSubject;
		private Label lblMailBCC;
		private Button btnQuit;
		private Label lblMailFrom;
		private Label lblMailTo;
		private Button btnDeleteAttachment;
		private Label lblMailText;
		private RadioButton rbServerTypeHTML;
		private Label lblServerType;
		private RadioButton rbServerTypeText;
		private ListBox lbAttachments;
		private Button btnAddAttachments;
		private Label lblAttachment;
		private GroupBox grpMailSettings;
		private Label lblServerPort;
		private Label lblMailServer;
		private Label lblUsername;
		private Label lblPassword;
		private GroupBox grpGeneralSettings;
		private Label lblArchiveFolder;
		private Label lblWorkingFolder;
		private DevExpress.XtraEditors.ButtonEdit buttonEditWorkingFolder;
		private DevExpress.XtraEditors.ButtonEdit buttonEditArchiveFolder;
		private DevExpress.XtraEditors.TextEdit textEditPassword;
		private DevExpress.XtraEditors.TextEdit textEditUsername;
		private DevExpress.XtraEditors.TextEdit textEditMailServer;
		private DevExpress.XtraEditors.TextEdit textEditMailFrom;
		private DevExpress.XtraEditors.SimpleButton simpleButtonSaveSettings;
		private DevExpress.XtraEditors.SimpleButton simpleButtonSendMail;
		private DevExpress.XtraEditors.TextEdit textEditMailText;
		private DevExpress.XtraEditors.TextEdit textEditMailSubject;
		private DevExpress.XtraEditors.TextEdit textEditMailBCC;
		private DevExpress.XtraEditors.TextEdit textEditMailTo;
		private DevExpress.XtraEditors.CheckEdit checkEditSecureConnection;
		private DevExpress.XtraEditors.TextEdit textEditMailServerPort;

		public frmSettings()
		{
			InitializeComponent();
		}

		private void frmSettings_Load(System.Object sender, System.EventArgs e)
		{
			GetFormSettings();
		}

		/// <summary>
		/// The locals start as empty strings, port 25 and secure off, and are passed by ref to
		/// GetSettings. Whatever they hold afterwards is copied into the editors.
		/// </summary>
		private void GetFormSettings()
		{
			clsSettingsXML settings = new clsSettingsXML();

			settings.SettingsLocation = this.SettingsLocation;

			string strMailFrom = string.Empty;
			string strMailServer = string.Empty;
			int intMailServerPort = 25;
			string strUsername = string.Empty;
			string strPassword = string.Empty;
			bool blnMailSecure = false;

			settings.GetSettings(ref strMailFrom, ref strMailServer, ref intMailServerPort, ref strUsername, ref strPassword, ref blnMailSecure);
			this.textEditMailFrom.EditValue = strMailFrom;
			this.textEditMailServer.EditValue = strMailServer;
			this.textEditMailServerPort.EditValue = intMailServerPort;
			this.textEditUsername.EditValue = strUsername;
			this.textEditPassword.EditValue = strPassword;
			this.checkEditSecureConnection.Checked = blnMailSecure;
		}

		/// <summary>
		/// Uses a new store aimed at the same SettingsLocation. The six values go in the same order
		/// that GetSettings fills them: from, server, port, user, password, secure.
		/// </summary>
		private void SaveFormSettings()
		{
			clsSettingsXML settings = new clsSettingsXML();

			settings.SettingsLocation = this.SettingsLocation;

			// The save handler has checked that the port text parses as a whole number.
			settings.SaveSettings(this.textEditMailFrom.EditValue.ToString(), this.textEditMailServer.EditValue.ToString(), Convert.ToInt32(this.textEditMailServerPort.EditValue.ToString()), this.textEditUsername.EditValue.ToString(), this.textEditPassword.EditValue.ToString(), this.checkEditSecureConnection.Checked);
			MessageBox.Show("Settings Saved");
		}

		/// <summary>
		/// The checks run in a fixed order: server, port present, port numeric, username, then
		/// password. The first failure shows a message and returns, so nothing is written. For
		/// example, a port of "25a" fails TryParse, and so does "99999999999" because it exceeds
		/// Int32. The range of a valid port is not checked here.
		/// </summary>
		private void simpleButtonSaveSettings_Click(System.Object sender, System.EventArgs e)
		{
			if (this.textEditMailServer.Text.Length == 0)
			{
				MessageBox.Show("Mailserver is empty\r\nSave cancelled", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			if (this.textEditMailServerPort.Text.Length == 0)
			{
				MessageBox.Show("Mailserver Port is empty\r\nsave cancelled", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			int intPort;
			if (!int.TryParse(this.textEditMailServerPort.Text, out intPort))
			{
				MessageBox.Show("Mailserver Port is not a number\r\nsave cancelled", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			if (this.textEditUsername.Text.Length == 0)
			{
				MessageBox.Show("Username is empty\r\nsave cancelled", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			if (this.textEditPassword.Text.Length == 0)
			{
				MessageBox.Show("Password is empty\r\nsave cancelled", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			SaveFormSettings();
		}

		/// <summary>
		/// Captions change only for an exact, case-sensitive match on "NL", "FR" or "EN". Any other
		/// code, such as "nl", leaves every caption as it was.
		/// </summary>
		private void TranslateToLanguage(string strLanguage = "NL")
		{
			if (strLanguage == "NL")
			{
				this.grpMailSettings.Text = "Instellingen";
				this.lblMailServer.Text = "Server:";
				this.lblUsername.Text = "Gebruiker:";
				this.lblPassword.Text = "Wachtwoord:";
				this.lblServerPort.Text = "Poort:";
				this.checkEditSecureConnection.Text = "Beveiligd";
				this.simpleButtonSaveSettings.Text = "Bewaar";
				this.lblMailFrom.Text = "Van:";
				this.lblMailTo.Text = "Aan:";
				this.lblMailSubject.Text = "Onderwerp:";
				this.lblMailText.Text = "Tekst:";
				this.simpleButtonSendMail.Text = "Verzenden";
				this.btnQuit.Text = "Sluiten";
			}

			if (strLanguage == "FR")
			{
				this.grpMailSettings.Text = "Paramètres";
				this.lblMailServer.Text = "Serveur:";
				this.lblUsername.Text = "Utilisateur:";
				this.lblPassword.Text = "Mot-de-passe:";
				this.lblServerPort.Text = "Porte:";
				this.checkEditSecureConnection.Text = "Securisé";
				this.simpleButtonSaveSettings.Text = "Sauvegarder";
				this.lblMailFrom.Text = "De:";
				this.lblMailTo.Text = "Vers:";
				this.lblMailSubject.Text = "Sujet:";
				this.lblMailText.Text = "Texte:";
				this.simpleButtonSendMail.Text = "Envoyer";
				this.btnQuit.Text = "Fermer";
				
			}

			if (strLanguage == "EN")
			{
				this.grpMailSettings.Text = "Settings";
				this.lblMailServer.Text = "Server:";
				this.lblUsername.Text = "Username:";
				this.lblPassword.Text = "Password:";
				this.lblServerPort.Text = "Port:";
				this.checkEditSecureConnection.Text = "Secure";
				this.simpleButtonSaveSettings.Text = "Save";
				this.lblMailFrom.Text = "From:";
				this.lblMailTo.Text = "To:";
				this.lblMailSubject.Text = "Subject:";
				this.lblMailText.Text = "Text:";
				this.simpleButtonSendMail.Text = "Send";
				this.btnQuit.Text = "Close";
			}
		}

		/// <summary>
		/// Each required field is checked for null before empty, because calling ToString on a null
		/// EditValue would throw. From and to must be valid addresses. BCC is optional and is
		/// validated only when it holds text. Subject and text must be non-empty, and the first
		/// failure stops before sending.
		/// </summary>
		private void simpleButtonSendMail_Click(object sender, System.EventArgs e)
		{
			if (this.textEditMailFrom.EditValue == null)
			{
				MessageBox.Show("Mail from is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			if (this.textEditMailFrom.EditValue.ToString() == string.Empty)
			{
				MessageBox.Show("Mail from is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			if (clsEasyMail.isValidEmail(this.textEditMailFrom.EditValue.ToString()) == false)
			{
				MessageBox.Show("Mail from invalid email address", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			if (this.textEditMailTo.EditValue == null)
			{
				MessageBox.Show("Mail to is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;

			}

			if (this.textEditMailTo.EditValue.ToString() == string.Empty)
			{
				MessageBox.Show("Mail to is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;

			}

			if (clsEasyMail.isValidEmail(this.textEditMailTo.EditValue.ToString()) == false)
			{
				MessageBox.Show("Mail to invalid email address", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			if (this.textEditMailBCC.EditValue != null)
			{
				if (this.textEditMailBCC.EditValue.ToString() != string.Empty)
				{
					if (clsEasyMail.isValidEmail(this.textEditMailBCC.EditValue.ToString()) == false)
					{
						MessageBox.Show("Mail bcc invalid email address", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
						return;
					}
				}
			}

			if (this.textEditMailSubject.EditValue == null)
			{
				MessageBox.Show("Mail subject is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;

			}
			if (this.textEditMailSubject.EditValue.ToString() == string.Empty)
			{
				MessageBox.Show("Mail subject is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}

			if (this.textEditMailText.EditValue == null)
			{
				MessageBox.Show("Mail text is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			if (this.textEditMailText.EditValue.ToString() == string.Empty)
			{
				MessageBox.Show("Mail text is empty", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}


			SendMailFormTest();
		}

		/// <summary>
		/// The from and to addresses are reused as their display names.
		/// </summary>
		private void SendMailFormTest()
		{
			clsEasyMail mail = new clsEasyMail();

			mail.FromEmail = this.textEditMailFrom.EditValue.ToString();
			mail.FromName = this.textEditMailFrom.EditValue.ToString();
			mail.ToEmail = this.textEditMailTo.EditValue.ToString();
			mail.ToName = this.textEditMailTo.EditValue.ToString();

			// A BCC is set only when the field holds text, so an empty field sends the message
			// without one.
			if (this.textEditMailBCC.EditValue != null)
			{
				if (this.textEditMailBCC.EditValue.ToString() != string.Empty)
				{
					mail.BCCEmail = this.textEditMailBCC.EditValue.ToString();
				}
			}
			mail.UseSSL = this.checkEditSecureConnection.Checked;
			// The port is parsed again here because the test-send path never goes through the save
			// handler's check. A failed parse stops before Send.
			int intPort;
			if (!int.TryParse(this.textEditMailServerPort.EditValue.ToString(), out intPort))
			{
				MessageBox.Show("Mailserver Port is not a number", "EasyMail", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			mail.ServerPort = intPort;

			mail.Body = this.textEditMailText.EditValue.ToString();
			mail.OutGoingServerName = this.textEditMailServer.EditValue.ToString();
			mail.Password = this.textEditPassword.EditValue.ToString();
			mail.UserName = this.textEditUsername.EditValue.ToString();
			mail.Subject = this.textEditMailSubject.EditValue.ToString();
			// Send is expected to report problems through ErrorMessage rather than a return value.
			mail.Send();

			// Any non-empty ErrorMessage is treated as a failure and shown as it is; an empty one
			// produces no confirmation.
			if (mail.ErrorMessage.Length > 0)
			{
				MessageBox.Show(mail.ErrorMessage);
			}
		}

		/// <summary>
		/// Must be assigned before the form is shown, since frmSettings_Load reads it immediately.
		/// </summary>
		public string SettingsLocation
		{
			get
			{
				return gSettingsLocation;
			}
			set
			{
				gSettingsLocation = value;
			}
		}

		/// <summary>
		/// Disposes the designer component container only on explicit disposal, then lets the base
		/// form release its controls.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the layout, wires the Load, save and send handlers, and brackets editor property
		/// setup with BeginInit and EndInit so the editors apply their settings together. The
		/// attachment, message-type and general-folder controls are created but start hidden. The
		/// port editor starts with the text "25", which the Load handler replaces with the stored
		/// integer.
		/// </summary>
		private void InitializeComponent()
		{
			this.grpMailTest = new System.Windows.Forms.GroupBox();
			this.simpleButtonSendMail = new DevExpress.XtraEditors.SimpleButton();
			this.textEditMailText = new DevExpress.XtraEditors.TextEdit();
			this.textEditMailSubject = new DevExpress.XtraEditors.TextEdit();
			this.textEditMailBCC = new DevExpress.XtraEditors.TextEdit();
			this.textEditMailTo = new DevExpress.XtraEditors.TextEdit();
			this.lblMailSubject = new System.Windows.Forms.Label();
			this.lblMailBCC = new System.Windows.Forms.Label();
			this.btnQuit = new System.Windows.Forms.Button();
			this.lblMailTo = new System.Windows.Forms.Label();
			this.btnDeleteAttachment = new System.Windows.Forms.Button();
			this.lblMailText = new System.Windows.Forms.Label();
			this.rbServerTypeHTML = new System.Windows.Forms.RadioButton();
			this.lblServerType = new System.Windows.Forms.Label();
			this.rbServerTypeText = new System.Windows.Forms.RadioButton();
			this.lbAttachments = new System.Windows.Forms.ListBox();
			this.btnAddAttachments = new System.Windows.Forms.Button();
			this.lblAttachment = new System.Windows.Forms.Label();
			this.lblMailFrom = new System.Windows.Forms.Label();
			this.grpMailSettings = new System.Windows.Forms.GroupBox();
			this.checkEditSecureConnection = new DevExpress.XtraEditors.CheckEdit();
			this.textEditMailServerPort = new DevExpress.XtraEditors.TextEdit();
			this.textEditPassword = new DevExpress.XtraEditors.TextEdit();
			this.textEditUsername = new DevExpress.XtraEditors.TextEdit();
			this.textEditMailServer = new DevExpress.XtraEditors.TextEdit();
			this.textEditMailFrom = new DevExpress.XtraEditors.TextEdit();
			this.simpleButtonSaveSettings = new DevExpress.XtraEditors.SimpleButton();
			this.lblServerPort = new System.Windows.Forms.Label();
			this.lblMailServer = new System.Windows.Forms.Label();
			this.lblUsername = new System.Windows.Forms.Label();
			this.lblPassword = new System.Windows.Forms.Label();
			this.grpGeneralSettings = new System.Windows.Forms.GroupBox();
			this.buttonEditArchiveFolder = new DevExpress.XtraEditors.ButtonEdit();
			this.buttonEditWorkingFolder = new DevExpress.XtraEditors.ButtonEdit();
			this.lblArchiveFolder = new System.Windows.Forms.Label();
			this.lblWorkingFolder = new System.Windows.Forms.Label();
			this.grpMailTest.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailText.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailSubject.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailBCC.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailTo.Properties)).BeginInit();
			this.grpMailSettings.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.checkEditSecureConnection.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailServerPort.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditPassword.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditUsername.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailServer.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailFrom.Properties)).BeginInit();
			this.grpGeneralSettings.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.buttonEditArchiveFolder.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.buttonEditWorkingFolder.Properties)).BeginInit();
			this.SuspendLayout();

			//
			//grpMailTest
			//
			this.grpMailTest.Controls.Add(this.simpleButtonSendMail);
			this.grpMailTest.Controls.Add(this.textEditMailText);
			this.grpMailTest.Controls.Add(this.textEditMailSubject);
			this.grpMailTest.Controls.Add(this.textEditMailBCC);
			this.grpMailTest.Controls.Add(this.textEditMailTo);
			this.grpMailTest.Controls.Add(this.lblMailSubject);
			this.grpMailTest.Controls.Add(this.lblMailBCC);
			this.grpMailTest.Controls.Add(this.btnQuit);
			this.grpMailTest.Controls.Add(this.lblMailTo);
			this.grpMailTest.Controls.Add(this.btnDeleteAttachment);
			this.grpMailTest.Controls.Add(this.lblMailText);
			this.grpMailTest.Controls.Add(this.rbServerTypeHTML);
			this.grpMailTest.Controls.Add(this.lblServerType);
			this.grpMailTest.Controls.Add(this.rbServerTypeText);
			this.grpMailTest.Controls.Add(this.lbAttachments);
			this.grpMailTest.Controls.Add(this.btnAddAttachments);
			this.grpMailTest.Controls.Add(this.lblAttachment);
			this.grpMailTest.Location = new System.Drawing.Point(9, 144);
			this.grpMailTest.Name = "grpMailTest";
			this.grpMailTest.Size = new System.Drawing.Size(534, 153);
			this.grpMailTest.TabIndex = 28;
			this.grpMailTest.TabStop = false;
			this.grpMailTest.Text = "Mail Test";
			//
			//simpleButtonSendMail
			//
			this.simpleButtonSendMail.Location = new System.Drawing.Point(416, 127);
			this.simpleButtonSendMail.Name = "simpleButtonSendMail";
			this.simpleButtonSendMail.Size = new System.Drawing.Size(107, 23);
			this.simpleButtonSendMail.TabIndex = 32;
			this.simpleButtonSendMail.Text = "Send Mail";
			this.simpleButtonSendMail.Click += new System.EventHandler(simpleButtonSendMail_Click);
			//
			//textEditMailText
			//
			this.textEditMailText.Location = new System.Drawing.Point(93, 94);
			this.textEditMailText.Name = "textEditMailText";
			this.textEditMailText.Size = new System.Drawing.Size(425, 20);
			this.textEditMailText.TabIndex = 31;
			//
			//textEditMailSubject
			//
			this.textEditMailSubject.Location = new System.Drawing.Point(93, 68);
			this.textEditMailSubject.Name = "textEditMailSubject";
			this.textEditMailSubject.Size = new System.Drawing.Size(425, 20);
			this.textEditMailSubject.TabIndex = 30;
			//
			//textEditMailBCC
			//
			this.textEditMailBCC.Location = new System.Drawing.Point(93, 42);
			this.textEditMailBCC.Name = "textEditMailBCC";
			this.textEditMailBCC.Size = new System.Drawing.Size(425, 20);
			this.textEditMailBCC.TabIndex = 29;
			//
			//textEditMailTo
			//
			this.textEditMailTo.Location = new System.Drawing.Point(93, 16);
			this.textEditMailTo.Name = "textEditMailTo";
			this.textEditMailTo.Size = new System.Drawing.Size(425, 20);
			this.textEditMailTo.TabIndex = 28;
			//
			//lblMailSubject
			//
			this.lblMailSubject.AutoSize = true;
			this.lblMailSubject.Location = new System.Drawing.Point(7, 71);
			this.lblMailSubject.Name = "lblMailSubject";
			this.lblMailSubject.Size = new System.Drawing.Size(46, 13);
			this.lblMailSubject.TabIndex = 26;
			this.lblMailSubject.Text = "Subject:";
			//
			//lblMailBCC
			//
			this.lblMailBCC.AutoSize = true;
			this.lblMailBCC.Location = new System.Drawing.Point(7, 45);
			this.lblMailBCC.Name = "lblMailBCC";
			this.lblMailBCC.Size = new System.Drawing.Size(31, 13);
			this.lblMailBCC.TabIndex = 24;
			this.lblMailBCC.Text = "BCC:";
			//
			//btnQuit
			//
			this.btnQuit.Location = new System.Drawing.Point(408, 216);
			this.btnQuit.Name = "btnQuit";
			this.btnQuit.Size = new System.Drawing.Size(110, 23);
			this.btnQuit.TabIndex = 21;
			this.btnQuit.Text = "Quit";
			this.btnQuit.UseVisualStyleBackColor = true;
			//
			//lblMailTo
			//
			this.lblMailTo.AutoSize = true;
			this.lblMailTo.Location = new System.Drawing.Point(7, 19);
			this.lblMailTo.Name = "lblMailTo";
			this.lblMailTo.Size = new System.Drawing.Size(23, 13);
			this.lblMailTo.TabIndex = 3;
			this.lblMailTo.Text = "To:";
			//
			//btnDeleteAttachment
			//
			this.btnDeleteAttachment.Location = new System.Drawing.Point(199, 214);
			this.btnDeleteAttachment.Name = "btnDeleteAttachment";
			this.btnDeleteAttachment.Size = new System.Drawing.Size(108, 23);
			this.btnDeleteAttachment.TabIndex = 12;
			this.btnDeleteAttachment.Text = "Delete Attachment";
			this.btnDeleteAttachment.UseVisualStyleBackColor = true;
			this.btnDeleteAttachment.Visible = false;
			//
			//lblMailText
			//
			this.lblMailText.AutoSize = true;
			this.lblMailText.Location = new System.Drawing.Point(7, 97);
			this.lblMailText.Name = "lblMailText";
			this.lblMailText.Size = new System.Drawing.Size(31, 13);
			this.lblMailText.TabIndex = 19;
			this.lblMailText.Text = "Text:";
			//
			//rbServerTypeHTML
			//
			this.rbServerTypeHTML.AutoSize = true;
			this.rbServerTypeHTML.Location = new System.Drawing.Point(125, 154);
			this.rbServerTypeHTML.Name = "rbServerTypeHTML";
			this.rbServerTypeHTML.Size = new System.Drawing.Size(55, 17);
			this.rbServerTypeHTML.TabIndex = 9;
			this.rbServerTypeHTML.TabStop = true;
			this.rbServerTypeHTML.Text = "HTML";
			this.rbServerTypeHTML.UseVisualStyleBackColor = true;
			this.rbServerTypeHTML.Visible = false;
			//
			//lblServerType
			//
			this.lblServerType.AutoSize = true;
			this.lblServerType.Location = new System.Drawing.Point(4, 154);
			this.lblServerType.Name = "lblServerType";
			this.lblServerType.Size = new System.Drawing.Size(34, 13);
			this.lblServerType.TabIndex = 5;
			this.lblServerType.Text = "Type:";
			this.lblServerType.Visible = false;
			//
			//rbServerTypeText
			//
			this.rbServerTypeText.AutoSize = true;
			this.rbServerTypeText.Location = new System.Drawing.Point(73, 154);
			this.rbServerTypeText.Name = "rbServerTypeText";
			this.rbServerTypeText.Size = new System.Drawing.Size(46, 17);
			this.rbServerTypeText.TabIndex = 8;
			this.rbServerTypeText.TabStop = true;
			this.rbServerTypeText.Text = "Text";
			this.rbServerTypeText.UseVisualStyleBackColor = true;
			this.rbServerTypeText.Visible = false;
			//
			//lbAttachments
			//
			this.lbAttachments.FormattingEnabled = true;
			this.lbAttachments.Location = new System.Drawing.Point(73, 181);
			this.lbAttachments.Name = "lbAttachments";
			this.lbAttachments.Size = new System.Drawing.Size(120, 56);
			this.lbAttachments.TabIndex = 11;
			this.lbAttachments.Visible = false;
			//
			//btnAddAttachments
			//
			this.btnAddAttachments.Location = new System.Drawing.Point(199, 185);
			this.btnAddAttachments.Name = "btnAddAttachments";
			this.btnAddAttachments.Size = new System.Drawing.Size(108, 23);
			this.btnAddAttachments.TabIndex = 0;
			this.btnAddAttachments.Text = "Add Attachment";
			this.btnAddAttachments.UseVisualStyleBackColor = true;
			this.btnAddAttachments.Visible = false;
			//
			//lblAttachment
			//
			this.lblAttachment.AutoSize = true;
			this.lblAttachment.Location = new System.Drawing.Point(6, 181);
			this.lblAttachment.Name = "lblAttachment";
			this.lblAttachment.Size = new System.Drawing.Size(64, 13);
			this.lblAttachment.TabIndex = 10;
			this.lblAttachment.Text = "Attachment:";
			this.lblAttachment.Visible = false;
			//
			//lblMailFrom
			//
			this.lblMailFrom.AutoSize = true;
			this.lblMailFrom.Location = new System.Drawing.Point(18, 22);
			this.lblMailFrom.Name = "lblMailFrom";
			this.lblMailFrom.Size = new System.Drawing.Size(35, 13);
			this.lblMailFrom.TabIndex = 1;
			this.lblMailFrom.Text = "Email:";
			//
			//grpMailSettings
			//
			this.grpMailSettings.Controls.Add(this.checkEditSecureConnection);
			this.grpMailSettings.Controls.Add(this.textEditMailServerPort);
			this.grpMailSettings.Controls.Add(this.textEditPassword);
			this.grpMailSettings.Controls.Add(this.textEditUsername);
			this.grpMailSettings.Controls.Add(this.textEditMailServer);
			this.grpMailSettings.Controls.Add(this.textEditMailFrom);
			this.grpMailSettings.Controls.Add(this.simpleButtonSaveSettings);
			this.grpMailSettings.Controls.Add(this.lblServerPort);
			this.grpMailSettings.Controls.Add(this.lblMailServer);
			this.grpMailSettings.Controls.Add(this.lblMailFrom);
			this.grpMailSettings.Controls.Add(this.lblUsername);
			this.grpMailSettings.Controls.Add(this.lblPassword);
			this.grpMailSettings.Location = new System.Drawing.Point(9, 12);
			this.grpMailSettings.Name = "grpMailSettings";
			this.grpMailSettings.Size = new System.Drawing.Size(537, 126);
			this.grpMailSettings.TabIndex = 29;
			this.grpMailSettings.TabStop = false;
			this.grpMailSettings.Text = "Mail Settings";
			//
			//checkEditSecureConnection
			//
			this.checkEditSecureConnection.Location = new System.Drawing.Point(401, 75);
			this.checkEditSecureConnection.Name = "checkEditSecureConnection";
			this.checkEditSecureConnection.Properties.Caption = "Secure Connection";
			this.checkEditSecureConnection.Size = new System.Drawing.Size(130, 19);
			this.checkEditSecureConnection.TabIndex = 32;
			//
			//textEditMailServerPort
			//
			this.textEditMailServerPort.EditValue = "25";
			this.textEditMailServerPort.Location = new System.Drawing.Point(465, 45);
			this.textEditMailServerPort.Name = "textEditMailServerPort";
			this.textEditMailServerPort.Size = new System.Drawing.Size(53, 20);
			this.textEditMailServerPort.TabIndex = 31;
			//
			//textEditPassword
			//
			this.textEditPassword.Location = new System.Drawing.Point(93, 97);
			this.textEditPassword.Name = "textEditPassword";
			this.textEditPassword.Properties.PasswordChar = '*';
			this.textEditPassword.Size = new System.Drawing.Size(302, 20);
			this.textEditPassword.TabIndex = 30;
			//
			//textEditUsername
			//
			this.textEditUsername.Location = new System.Drawing.Point(93, 72);
			this.textEditUsername.Name = "textEditUsername";
			this.textEditUsername.Size = new System.Drawing.Size(302, 20);
			this.textEditUsername.TabIndex = 29;
			//
			//textEditMailServer
			//
			this.textEditMailServer.Location = new System.Drawing.Point(93, 45);
			this.textEditMailServer.Name = "textEditMailServer";
			this.textEditMailServer.Size = new System.Drawing.Size(314, 20);
			this.textEditMailServer.TabIndex = 28;
			//
			//textEditMailFrom
			//
			this.textEditMailFrom.Location = new System.Drawing.Point(93, 19);
			this.textEditMailFrom.Name = "textEditMailFrom";
			this.textEditMailFrom.Size = new System.Drawing.Size(425, 20);
			this.textEditMailFrom.TabIndex = 27;
			//
			//simpleButtonSaveSettings
			//
			this.simpleButtonSaveSettings.Location = new System.Drawing.Point(411, 100);
			this.simpleButtonSaveSettings.Name = "simpleButtonSaveSettings";
			this.simpleButtonSaveSettings.Size = new System.Drawing.Size(107, 23);
			this.simpleButtonSaveSettings.TabIndex = 26;
			this.simpleButtonSaveSettings.Text = "Save Settings";
			this.simpleButtonSaveSettings.Click += new System.EventHandler(simpleButtonSaveSettings_Click);
			//
			//lblServerPort
			//
			this.lblServerPort.AutoSize = true;
			this.lblServerPort.Location = new System.Drawing.Point(413, 48);
			this.lblServerPort.Name = "lblServerPort";
			this.lblServerPort.Size = new System.Drawing.Size(29, 13);
			this.lblServerPort.TabIndex = 24;
			this.lblServerPort.Text = "Port:";
			//
			//lblMailServer
			//
			this.lblMailServer.AutoSize = true;
			this.lblMailServer.Location = new System.Drawing.Point(17, 48);
			this.lblMailServer.Name = "lblMailServer";
			this.lblMailServer.Size = new System.Drawing.Size(41, 13);
			this.lblMailServer.TabIndex = 4;
			this.lblMailServer.Text = "Server:";
			//
			//lblUsername
			//
			this.lblUsername.AutoSize = true;
			this.lblUsername.Location = new System.Drawing.Point(17, 74);
			this.lblUsername.Name = "lblUsername";
			this.lblUsername.Size = new System.Drawing.Size(58, 13);
			this.lblUsername.TabIndex = 13;
			this.lblUsername.Text = "Username:";
			//
			//lblPassword
			//
			this.lblPassword.AutoSize = true;
			this.lblPassword.Location = new System.Drawing.Point(18, 97);
			this.lblPassword.Name = "lblPassword";
			this.lblPassword.Size = new System.Drawing.Size(56, 13);
			this.lblPassword.TabIndex = 14;
			this.lblPassword.Text = "Password:";
			//
			//grpGeneralSettings
			//
			this.grpGeneralSettings.Controls.Add(this.buttonEditArchiveFolder);
			this.grpGeneralSettings.Controls.Add(this.buttonEditWorkingFolder);
			this.grpGeneralSettings.Controls.Add(this.lblArchiveFolder);
			this.grpGeneralSettings.Controls.Add(this.lblWorkingFolder);
			this.grpGeneralSettings.Location = new System.Drawing.Point(6, 303);
			this.grpGeneralSettings.Name = "grpGeneralSettings";
			this.grpGeneralSettings.Size = new System.Drawing.Size(537, 74);
			this.grpGeneralSettings.TabIndex = 30;
			this.grpGeneralSettings.TabStop = false;
			this.grpGeneralSettings.Text = "General";
			this.grpGeneralSettings.Visible = false;
			//
			//buttonEditArchiveFolder
			//
			this.buttonEditArchiveFolder.Location = new System.Drawing.Point(105, 39);
			this.buttonEditArchiveFolder.Name = "buttonEditArchiveFolder";
			this.buttonEditArchiveFolder.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {new DevExpress.XtraEditors.Controls.EditorButton()});
			this.buttonEditArchiveFolder.Size = new System.Drawing.Size(413, 20);
			this.buttonEditArchiveFolder.TabIndex = 28;
			//
			//buttonEditWorkingFolder
			//
			this.buttonEditWorkingFolder.Location = new System.Drawing.Point(105, 15);
			this.buttonEditWorkingFolder.Name = "buttonEditWorkingFolder";
			this.buttonEditWorkingFolder.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {new DevExpress.XtraEditors.Controls.EditorButton()});
			this.buttonEditWorkingFolder.Size = new System.Drawing.Size(413, 20);
			this.buttonEditWorkingFolder.TabIndex = 27;
			//
			//lblArchiveFolder
			//
			this.lblArchiveFolder.AutoSize = true;
			this.lblArchiveFolder.Location = new System.Drawing.Point(20, 46);
			this.lblArchiveFolder.Name = "lblArchiveFolder";
			this.lblArchiveFolder.Size = new System.Drawing.Size(75, 13);
			this.lblArchiveFolder.TabIndex = 24;
			this.lblArchiveFolder.Text = "Archive folder:";
			//
			//lblWorkingFolder
			//
			this.lblWorkingFolder.AutoSize = true;
			this.lblWorkingFolder.Location = new System.Drawing.Point(20, 22);
			this.lblWorkingFolder.Name = "lblWorkingFolder";
			this.lblWorkingFolder.Size = new System.Drawing.Size(79, 13);
			this.lblWorkingFolder.TabIndex = 4;
			this.lblWorkingFolder.Text = "Working folder:";
			//
			//frmSettings
			//
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(559, 303);
			this.Controls.Add(this.grpGeneralSettings);
			this.Controls.Add(this.grpMailSettings);
			this.Controls.Add(this.grpMailTest);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmSettings";
			this.Text = "Settings";
			this.Load += new System.EventHandler(frmSettings_Load);
			this.grpMailTest.ResumeLayout(false);
			this.grpMailTest.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailText.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailSubject.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailBCC.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailTo.Properties)).EndInit();
			this.grpMailSettings.ResumeLayout(false);
			this.grpMailSettings.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.checkEditSecureConnection.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailServerPort.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditPassword.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditUsername.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailServer.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.textEditMailFrom.Properties)).EndInit();
			this.grpGeneralSettings.ResumeLayout(false);
			this.grpGeneralSettings.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.buttonEditArchiveFolder.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.buttonEditWorkingFolder.Properties)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
