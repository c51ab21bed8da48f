namespace CalleTix
{
    partial class frmMailTexts
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.simpleButtonClose = new DevExpress.XtraEditors.SimpleButton();
            this.simpleButtonSave = new DevExpress.XtraEditors.SimpleButton();
            this.xtraTabControlMailTexts = new DevExpress.XtraTab.XtraTabControl();
            this.xtraTabPageNL = new DevExpress.XtraTab.XtraTabPage();
            this.memoEditNL = new DevExpress.XtraEditors.MemoEdit();
            this.textEditSubjectNL = new DevExpress.XtraEditors.TextEdit();
            this.labelControlSubjectNL = new DevExpress.XtraEditors.LabelControl();
            this.labelControlMailTextNL = new DevExpress.XtraEditors.LabelControl();
            this.xtraTabPageFR = new DevExpress.XtraTab.XtraTabPage();
            this.memoEditFR = new DevExpress.XtraEditors.MemoEdit();
            this.textEditSubjectFR = new DevExpress.XtraEditors.TextEdit();
            this.labelControlSubjectFR = new DevExpress.XtraEditors.LabelControl();
            this.labelControlMailTextFR = new DevExpress.XtraEditors.LabelControl();
            this.xtraTabPageEN = new DevExpress.XtraTab.XtraTabPage();
            this.memoEditEN = new DevExpress.XtraEditors.MemoEdit();
            this.textEditSubjectEN = new DevExpress.XtraEditors.TextEdit();
            this.labelControlSubjectEN = new DevExpress.XtraEditors.LabelControl();
            this.labelControlMailTextEN = new DevExpress.XtraEditors.LabelControl();
            this.xtraTabPageDE = new DevExpress.XtraTab.XtraTabPage();
            this.memoEditDE = new DevExpress.XtraEditors.MemoEdit();
            this.textEditSubjectDE = new DevExpress.XtraEditors.TextEdit();
            this.labelControlSubjectDE = new DevExpress.XtraEditors.LabelControl();
            this.labelControlMailTextDE = new DevExpress.XtraEditors.LabelControl();
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControlMailTexts)).BeginInit();
            this.xtraTabControlMailTexts.SuspendLayout();
            this.xtraTabPageNL.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditNL.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectNL.Properties)).BeginInit();
            this.xtraTabPageFR.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditFR.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectFR.Properties)).BeginInit();
            this.xtraTabPageEN.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditEN.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectEN.Properties)).BeginInit();
            this.xtraTabPageDE.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditDE.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectDE.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // simpleButtonClose
            // 
            this.simpleButtonClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.simpleButtonClose.Location = new System.Drawing.Point(553, 342);
            this.simpleButtonClose.Name = "simpleButtonClose";
            this.simpleButtonClose.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonClose.TabIndex = 5;
            this.simpleButtonClose.Text = "Close";
            this.simpleButtonClose.Click += new System.EventHandler(this.simpleButtonClose_Click);
            // 
            // simpleButtonSave
            // 
            this.simpleButtonSave.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.simpleButtonSave.Location = new System.Drawing.Point(471, 342);
            this.simpleButtonSave.Name = "simpleButtonSave";
            this.simpleButtonSave.Size = new System.Drawing.Size(75, 23);
            this.simpleButtonSave.TabIndex = 4;
            this.simpleButtonSave.Text = "Save";
            this.simpleButtonSave.Click += new System.EventHandler(this.simpleButtonSave_Click);
            // 
            // xtraTabControlMailTexts
            // 
            this.xtraTabControlMailTexts.Dock = System.Windows.Forms.DockStyle.Top;
            this.xtraTabControlMailTexts.Location = new System.Drawing.Point(0, 0);
            this.xtraTabControlMailTexts.Name = "xtraTabControlMailTexts";
            this.xtraTabControlMailTexts.SelectedTabPage = this.xtraTabPageNL;
            this.xtraTabControlMailTexts.Size = new System.Drawing.Size(640, 336);
            this.xtraTabControlMailTexts.TabIndex = 6;
            this.xtraTabControlMailTexts.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.xtraTabPageNL,
            this.xtraTabPageFR,
            this.xtraTabPageEN,
            this.xtraTabPageDE});
            // 
            // xtraTabPageNL
            // 
            this.xtraTabPageNL.Controls.Add(this.memoEditNL);
            this.xtraTabPageNL.Controls.Add(this.textEditSubjectNL);
            this.xtraTabPageNL.Controls.Add(this.labelControlSubjectNL);
            this.xtraTabPageNL.Controls.Add(this.labelControlMailTextNL);
            this.xtraTabPageNL.Name = "xtraTabPageNL";
            this.xtraTabPageNL.Size = new System.Drawing.Size(633, 307);
            this.xtraTabPageNL.Text = "NL";
            // 
            // memoEditNL
            // 
            this.memoEditNL.Location = new System.Drawing.Point(55, 35);
            this.memoEditNL.Name = "memoEditNL";
            this.memoEditNL.Size = new System.Drawing.Size(571, 269);
            this.memoEditNL.TabIndex = 6;
            // 
            // textEditSubjectNL
            // 
            this.textEditSubjectNL.Location = new System.Drawing.Point(55, 8);
            this.textEditSubjectNL.Name = "textEditSubjectNL";
            this.textEditSubjectNL.Size = new System.Drawing.Size(571, 20);
            this.textEditSubjectNL.TabIndex = 4;
            // 
            // labelControlSubjectNL
            // 
            this.labelControlSubjectNL.Location = new System.Drawing.Point(9, 15);
            this.labelControlSubjectNL.Name = "labelControlSubjectNL";
            this.labelControlSubjectNL.Size = new System.Drawing.Size(40, 13);
            this.labelControlSubjectNL.TabIndex = 5;
            this.labelControlSubjectNL.Text = "Subject:";
            // 
            // labelControlMailTextNL
            // 
            this.labelControlMailTextNL.Location = new System.Drawing.Point(9, 37);
            this.labelControlMailTextNL.Name = "labelControlMailTextNL";
            this.labelControlMailTextNL.Size = new System.Drawing.Size(26, 13);
            this.labelControlMailTextNL.TabIndex = 7;
            this.labelControlMailTextNL.Text = "Text:";
            // 
            // xtraTabPageFR
            // 
            this.xtraTabPageFR.Controls.Add(this.memoEditFR);
            this.xtraTabPageFR.Controls.Add(this.textEditSubjectFR);
            this.xtraTabPageFR.Controls.Add(this.labelControlSubjectFR);
            this.xtraTabPageFR.Controls.Add(this.labelControlMailTextFR);
            this.xtraTabPageFR.Name = "xtraTabPageFR";
            this.xtraTabPageFR.Size = new System.Drawing.Size(633, 307);
            this.xtraTabPageFR.Text = "FR";
            // 
            // memoEditFR
            // 
            this.memoEditFR.Location = new System.Drawing.Point(55, 35);
            this.memoEditFR.Name = "memoEditFR";
            this.memoEditFR.Size = new System.Drawing.Size(571, 269);
            this.memoEditFR.TabIndex = 6;
            // 
            // textEditSubjectFR
            // 
            this.textEditSubjectFR.Location = new System.Drawing.Point(55, 8);
            this.textEditSubjectFR.Name = "textEditSubjectFR";
            this.textEditSubjectFR.Size = new System.Drawing.Size(571, 20);
            this.textEditSubjectFR.TabIndex = 4;
            // 
            // labelControlSubjectFR
            // 
            this.labelControlSubjectFR.Location = new System.Drawing.Point(9, 15);
            this.labelControlSubjectFR.Name = "labelControlSubjectFR";
            this.labelControlSubjectFR.Size = new System.Drawing.Size(40, 13);
            this.labelControlSubjectFR.TabIndex = 5;
            this.labelControlSubjectFR.Text = "Subject:";
            // 
            // labelControlMailTextFR
            // 
            this.labelControlMailTextFR.Location = new System.Drawing.Point(9, 37);
            this.labelControlMailTextFR.Name = "labelControlMailTextFR";
            this.labelControlMailTextFR.Size = new System.Drawing.Size(26, 13);
            this.labelControlMailTextFR.TabIndex = 7;
            this.labelControlMailTextFR.Text = "Text:";
            // 
            // xtraTabPageEN
            // 
            this.xtraTabPageEN.Controls.Add(this.memoEditEN);
            this.xtraTabPageEN.Controls.Add(this.textEditSubjectEN);
            this.xtraTabPageEN.Controls.Add(this.labelControlSubjectEN);
            this.xtraTabPageEN.Controls.Add(this.labelControlMailTextEN);
            this.xtraTabPageEN.Name = "xtraTabPageEN";
            this.xtraTabPageEN.Size = new System.Drawing.Size(633, 307);
            this.xtraTabPageEN.Text = "EN";
            // 
            // memoEditEN
            // 
            this.memoEditEN.Location = new System.Drawing.Point(55, 35);
            this.memoEditEN.Name = "memoEditEN";
            this.memoEditEN.Size = new System.Drawing.Size(571, 269);
            this.memoEditEN.TabIndex = 6;
            // 
            // textEditSubjectEN
            // 
            this.textEditSubjectEN.Location = new System.Drawing.Point(55, 8);
            this.textEditSubjectEN.Name = "textEditSubjectEN";
            this.textEditSubjectEN.Size = new System.Drawing.Size(571, 20);
            this.textEditSubjectEN.TabIndex = 4;
            // 
            // labelControlSubjectEN
            // 
            this.labelControlSubjectEN.Location = new System.Drawing.Point(9, 15);
            this.labelControlSubjectEN.Name = "labelControlSubjectEN";
            this.labelControlSubjectEN.Size = new System.Drawing.Size(40, 13);
            this.labelControlSubjectEN.TabIndex = 5;
            this.labelControlSubjectEN.Text = "Subject:";
            // 
            // labelControlMailTextEN
            // 
            this.labelControlMailTextEN.Location = new System.Drawing.Point(9, 37);
            this.labelControlMailTextEN.Name = "labelControlMailTextEN";
            this.labelControlMailTextEN.Size = new System.Drawing.Size(26, 13);
            this.labelControlMailTextEN.TabIndex = 7;
            this.labelControlMailTextEN.Text = "Text:";
            // 
            // xtraTabPageDE
            // 
            this.xtraTabPageDE.Controls.Add(this.memoEditDE);
            this.xtraTabPageDE.Controls.Add(this.textEditSubjectDE);
            this.xtraTabPageDE.Controls.Add(this.labelControlSubjectDE);
            this.xtraTabPageDE.Controls.Add(this.labelControlMailTextDE);
            this.xtraTabPageDE.Name = "xtraTabPageDE";
            this.xtraTabPageDE.Size = new System.Drawing.Size(633, 307);
            this.xtraTabPageDE.Text = "DE";
            // 
            // memoEditDE
            // 
            this.memoEditDE.Location = new System.Drawing.Point(55, 35);
            this.memoEditDE.Name = "memoEditDE";
            this.memoEditDE.Size = new System.Drawing.Size(571, 269);
            this.memoEditDE.TabIndex = 6;
            // 
            // textEditSubjectDE
            // 
            this.textEditSubjectDE.Location = new System.Drawing.Point(55, 8);
            this.textEditSubjectDE.Name = "textEditSubjectDE";
            this.textEditSubjectDE.Size = new System.Drawing.Size(571, 20);
            this.textEditSubjectDE.TabIndex = 4;
            // 
            // labelControlSubjectDE
            // 
            this.labelControlSubjectDE.Location = new System.Drawing.Point(9, 15);
            this.labelControlSubjectDE.Name = "labelControlSubjectDE";
            this.labelControlSubjectDE.Size = new System.Drawing.Size(40, 13);
            this.labelControlSubjectDE.TabIndex = 5;
            this.labelControlSubjectDE.Text = "Subject:";
            // 
            // labelControlMailTextDE
            // 
            this.labelControlMailTextDE.Location = new System.Drawing.Point(9, 37);
            this.labelControlMailTextDE.Name = "labelControlMailTextDE";
            this.labelControlMailTextDE.Size = new System.Drawing.Size(26, 13);
            this.labelControlMailTextDE.TabIndex = 7;
            this.labelControlMailTextDE.Text = "Text:";
            // 
            // frmMailTexts
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(640, 377);
            this.Controls.Add(this.xtraTabControlMailTexts);
            this.Controls.Add(this.simpleButtonClose);
            this.Controls.Add(this.simpleButtonSave);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "frmMailTexts";
            this.Text = "Mail Texts";
            ((System.ComponentModel.ISupportInitialize)(this.xtraTabControlMailTexts)).EndInit();
            this.xtraTabControlMailTexts.ResumeLayout(false);
            this.xtraTabPageNL.ResumeLayout(false);
            this.xtraTabPageNL.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditNL.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectNL.Properties)).EndInit();
            this.xtraTabPageFR.ResumeLayout(false);
            this.xtraTabPageFR.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditFR.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectFR.Properties)).EndInit();
            this.xtraTabPageEN.ResumeLayout(false);
            this.xtraTabPageEN.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditEN.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectEN.Properties)).EndInit();
            this.xtraTabPageDE.ResumeLayout(false);
            this.xtraTabPageDE.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.memoEditDE.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textEditSubjectDE.Properties)).EndInit();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraEditors.SimpleButton simpleButtonClose;
        private DevExpress.XtraEditors.SimpleButton simpleButtonSave;
        private DevExpress.XtraTab.XtraTabControl xtraTabControlMailTexts;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageNL;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageFR;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageEN;
        private DevExpress.XtraTab.XtraTabPage xtraTabPageDE;
        private DevExpress.XtraEditors.MemoEdit memoEditNL;
        private DevExpress.XtraEditors.TextEdit textEditSubjectNL;
        private DevExpress.XtraEditors.LabelControl labelControlSubjectNL;
        private DevExpress.XtraEditors.LabelControl labelControlMailTextNL;
        private DevExpress.XtraEditors.MemoEdit memoEditFR;
        private DevExpress.XtraEditors.TextEdit textEditSubjectFR;
        private DevExpress.XtraEditors.LabelControl labelControlSubjectFR;
        private DevExpress.XtraEditors.LabelControl labelControlMailTextFR;
        private DevExpress.XtraEditors.MemoEdit memoEditEN;
        private DevExpress.XtraEditors.TextEdit textEditSubjectEN;
        private DevExpress.XtraEditors.LabelControl labelControlSubjectEN;
        private DevExpress.XtraEditors.LabelControl labelControlMailTextEN;
        private DevExpress.XtraEditors.MemoEdit memoEditDE;
        private DevExpress.XtraEditors.TextEdit textEditSubjectDE;
        private DevExpress.XtraEditors.LabelControl labelControlSubjectDE;
        private DevExpress.XtraEditors.LabelControl labelControlMailTextDE;
    }
}
