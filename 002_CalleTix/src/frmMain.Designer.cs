using System;
using System.Collections.Generic;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Grid;
using System.Security.Principal;
using DevExpress.Xpo;
using DevExpress.Xpo.DB;

namespace CalleTix
{
    /// <summary>
    /// Main form for TordeDor Reminders
    /// </summary>
    partial class frmMain : Form
    {
        private DevExpress.XtraGrid.GridControl gridControlReminders;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewReminders;
        private DevExpress.XtraEditors.SimpleButton simpleButtonSettings;
        private DevExpress.XtraEditors.SimpleButton simpleButtonSend;
        private DevExpress.XtraEditors.SimpleButton simpleButtonClose;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageReminders;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageHistory;
        private DevExpress.XtraGrid.GridControl gridControlHistory;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewHistory;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewRemindersDetail;
        private DevExpress.XtraEditors.SimpleButton simpleButtonReport;
        private DevExpress.XtraEditors.SimpleButton simpleButtonReminderTexts;
        private DevExpress.Xpo.XPCollection xpCollectionHistory;
        private DevExpress.XtraEditors.SimpleButton simpleButtonMailTexts;
        private DevExpress.XtraGrid.GridControl gridControlGDPR;
		private DevExpress.XtraGrid.Views.Grid.GridView gridViewGDPR;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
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
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.gridViewRemindersDetail = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridControlReminders = new DevExpress.XtraGrid.GridControl();
            this.gridViewReminders = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.simpleButtonSettings = new DevExpress.XtraEditors.SimpleButton();
            this.simpleButtonSend = new DevExpress.XtraEditors.SimpleButton();
            this.simpleButtonClose = new DevExpress.XtraEditors.SimpleButton();
            this.xtraTabControl1 = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPageReminders = new DevExpress.XtraTab.XtraTabPage();
            this.xtraTabPageHistory = new DevExpress.XtraTab.XtraTabPage();
            this.gridControlGDPR = new DevExpress.XtraGrid.GridControl();
            this.gridViewGDPR = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridControlHistory = new DevExpress.XtraGrid.GridControl();
            this.gridViewHistory = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.simpleButtonReport = new DevExpress.XtraEditors.SimpleButton();
            this.simpleButtonReminderTexts = new DevExpress.XtraEditors.SimpleButton();
            this.xpCollectionHistory = new DevExpress.Xpo.XPCollection(this.components);
            this.simpleButtonMailTexts = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewRemindersDetail)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlReminders)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewReminders)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).BeginInit();
            this.xtraTabControl1.SuspendLayout();
            this.xtraTabPageReminders.SuspendLayout();
            this.xtraTabPageHistory.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlGDPR)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewGDPR)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlHistory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewHistory)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xpCollectionHistory)).BeginInit();
            this.SuspendLayout();
            // 
            // gridViewRemindersDetail
            // 
            this.gridViewRemindersDetail.GridControl = this.gridControlReminders;
            this.gridViewRemindersDetail.Name = "gridViewRemindersDetail";
            // 
            // gridControlReminders
            // 
            this.gridControlReminders.Dock = System.Windows.Forms.DockStyle.Fill;
            gridLevelNode1.LevelTemplate = this.gridViewRemindersDetail;
            gridLevelNode1.RelationName = "Level1";
            this.gridControlReminders.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.gridControlReminders.Location = new System.Drawing.Point(0, 0);
            this.gridControlReminders.MainView = this.gridViewReminders;
            this.gridControlReminders.Name = "gridControlReminders";
            this.gridControlReminders.Size = new System.Drawing.Size(742, 303);
            this.gridControlReminders.TabIndex = 0;
            this.gridControlReminders.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewReminders,
            this.gridViewRemindersDetail});
            // 
            // gridViewReminders
            // 
            this.gridViewReminders.GridControl = this.gridControlReminders;
            this.gridViewReminders.Name = "gridViewReminders";
            // 
            // simpleButtonSettings
            // 
            this.simpleButtonSettings.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.simpleButtonSettings.Location = new System.Drawing.Point(12, 340);
            this.simpleButtonSettings.Name = "simpleButtonSettings";
            this.simpleButtonSettings.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonSettings.TabIndex = 1;
            this.simpleButtonSettings.Text = "Settings";
            this.simpleButtonSettings.Click += new System.EventHandler(this.simpleButtonSettings_Click);
            // 
            // simpleButtonSend
            // 
            this.simpleButtonSend.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.simpleButtonSend.Location = new System.Drawing.Point(594, 340);
            this.simpleButtonSend.Name = "simpleButtonSend";
            this.simpleButtonSend.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonSend.TabIndex = 2;
            this.simpleButtonSend.Text = "Send";
            this.simpleButtonSend.Click += new System.EventHandler(this.simpleButtonSend_Click);
            // 
            // simpleButtonClose
            // 
            this.simpleButtonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.simpleButtonClose.Location = new System.Drawing.Point(676, 340);
            this.simpleButtonClose.Name = "simpleButtonClose";
            this.simpleButtonClose.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonClose.TabIndex = 3;
            this.simpleButtonClose.Text = "Close";
            this.simpleButtonClose.Click += new System.EventHandler(this.simpleButtonClose_Click);
            // 
            // xtraTabControl1
            // 
            this.xtraTabControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.xtraTabControl1.Location = new System.Drawing.Point(3, 3);
            this.xtraTabControl1.Name = "xtraTabControl1";
            this.xtraTabControl1.SelectedTabPage = this.xtraTabPageReminders;
            this.xtraTabControl1.Size = new System.Drawing.Size(748, 331);
            this.xtraTabControl1.TabIndex = 4;
            this.xtraTabControl1.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtraTabPageReminders,
            this.xtraTabPageHistory});
            this.xtraTabControl1.Click += new System.EventHandler(this.xtraTabControl1_Click);
            // 
            // xtraTabPageReminders
            // 
            this.xtraTabPageReminders.Controls.Add(this.gridControlReminders);
            this.xtraTabPageReminders.Name = "xtraTabPageReminders";
            this.xtraTabPageReminders.Size = new System.Drawing.Size(742, 303);
            this.xtraTabPageReminders.Text = "Reminders";
            // 
            // xtraTabPageHistory
            // 
            this.xtraTabPageHistory.Controls.Add(this.gridControlGDPR);
            this.xtraTabPageHistory.Controls.Add(this.gridControlHistory);
            this.xtraTabPageHistory.Name = "xtraTabPageHistory";
            this.xtraTabPageHistory.Size = new System.Drawing.Size(742, 303);
            this.xtraTabPageHistory.Text = "History";
            // 
            // gridControlGDPR
            // 
            this.gridControlGDPR.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControlGDPR.Location = new System.Drawing.Point(0, 0);
            this.gridControlGDPR.MainView = this.gridViewGDPR;
            this.gridControlGDPR.Name = "gridControlGDPR";
            this.gridControlGDPR.Size = new System.Drawing.Size(742, 303);
            this.gridControlGDPR.TabIndex = 2;
            this.gridControlGDPR.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewGDPR});
            // 
            // gridViewGDPR
            // 
            this.gridViewGDPR.GridControl = this.gridControlGDPR;
            this.gridViewGDPR.Name = "gridViewGDPR";
            // 
            // gridControlHistory
            // 
            this.gridControlHistory.Location = new System.Drawing.Point(0, 0);
            this.gridControlHistory.MainView = this.gridViewHistory;
            this.gridControlHistory.Name = "gridControlHistory";
            this.gridControlHistory.Size = new System.Drawing.Size(742, 166);
            this.gridControlHistory.TabIndex = 1;
            this.gridControlHistory.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewHistory});
            this.gridControlHistory.Visible = false;
            // 
            // gridViewHistory
            // 
            this.gridViewHistory.GridControl = this.gridControlHistory;
            this.gridViewHistory.Name = "gridViewHistory";
            // 
            // simpleButtonReport
            // 
            this.simpleButtonReport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.simpleButtonReport.Location = new System.Drawing.Point(93, 340);
            this.simpleButtonReport.Name = "simpleButtonReport";
            this.simpleButtonReport.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonReport.TabIndex = 5;
            this.simpleButtonReport.Text = "Report";
            this.simpleButtonReport.Click += new System.EventHandler(this.simpleButtonReport_Click);
            // 
            // simpleButtonReminderTexts
            // 
            this.simpleButtonReminderTexts.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.simpleButtonReminderTexts.Location = new System.Drawing.Point(174, 340);
            this.simpleButtonReminderTexts.Name = "simpleButtonReminderTexts";
            this.simpleButtonReminderTexts.Size = new System.Drawing.Size(102, 23);
            this.simpleButtonReminderTexts.TabIndex = 6;
            this.simpleButtonReminderTexts.Text = "Reminder Texts";
            this.simpleButtonReminderTexts.Click += new System.EventHandler(this.simpleButtonReminderTexts_Click);
            // 
            // xpCollectionHistory
            // 
            this.xpCollectionHistory.ObjectType = typeof(CalleTix.clsMailHistory);
            // 
            // simpleButtonMailTexts
            // 
            this.simpleButtonMailTexts.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.simpleButtonMailTexts.Location = new System.Drawing.Point(282, 340);
            this.simpleButtonMailTexts.Name = "simpleButtonMailTexts";
            this.simpleButtonMailTexts.Size = new System.Drawing.Size(102, 23);
            this.simpleButtonMailTexts.TabIndex = 7;
            this.simpleButtonMailTexts.Text = "Mail Texts";
            this.simpleButtonMailTexts.Click += new System.EventHandler(this.simpleButtonMailTexts_Click);
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(763, 375);
            this.Controls.Add(this.simpleButtonMailTexts);
            this.Controls.Add(this.simpleButtonReminderTexts);
            this.Controls.Add(this.simpleButtonReport);
            this.Controls.Add(this.xtraTabControl1);
            this.Controls.Add(this.simpleButtonClose);
            this.Controls.Add(this.simpleButtonSend);
            this.Controls.Add(this.simpleButtonSettings);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmMain";
            this.Text = "TordeDor Reminders";
            ((System.ComponentModel.ISupportInitialize)(this.gridViewRemindersDetail)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlReminders)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewReminders)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControl1)).EndInit();
            this.xtraTabControl1.ResumeLayout(false);
            this.xtraTabPageReminders.ResumeLayout(false);
            this.xtraTabPageHistory.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridControlGDPR)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewGDPR)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlHistory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewHistory)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xpCollectionHistory)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
