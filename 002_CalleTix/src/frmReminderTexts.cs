/*
 * Shows a table of reminder texts in a grid that fills the form. Callers first assign the table
 * through DataTableReminderTexts and then call InitReminderTextsGrid, which binds it to the grid
 * and makes six columns read-only.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;

namespace CalleTix
{
    public class frmReminderTexts : Form
    {
        public frmReminderTexts()
        {
            InitializeComponent();
        }

        private IContainer components;
        private DataTable dataTableReminderTexts;

        /// <summary>
        /// "Grid Control" displaying reminder texts.
        /// </summary>
        private GridControl gridControlReminderTexts;
        private GridView gridViewReminderTexts;


        /// <summary>
        /// The grid reads the field only here, so a table assigned later is not shown until this
        /// runs again.
        /// </summary>
        public void InitReminderTextsGrid()
        {
            //grid control
            this.gridControlReminderTexts.DataSource = this.dataTableReminderTexts;

            // Columns are found by field name after binding, so the table must have these names.
            // Any other columns stay editable.
            this.gridViewReminderTexts.Columns["ReminderNbr"].OptionsColumn.ReadOnly = true;
            this.gridViewReminderTexts.Columns["Language"].OptionsColumn.ReadOnly = true;
            this.gridViewReminderTexts.Columns["Description"].OptionsColumn.ReadOnly = true;
            this.gridViewReminderTexts.Columns["Heading"].OptionsColumn.ReadOnly = true;
            this.gridViewReminderTexts.Columns["HeadingText"].OptionsColumn.ReadOnly = true;
            this.gridViewReminderTexts.Columns["ClosingText"].OptionsColumn.ReadOnly = true;
        }


        public DataTable DataTableReminderTexts
        {
            get { return dataTableReminderTexts; }
            set { dataTableReminderTexts = value; }
        }


        /// <summary>
        /// Releases the designer container's components before the base form cleans up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.gridControlReminderTexts = new DevExpress.XtraGrid.GridControl();
            this.gridViewReminderTexts = new DevExpress.XtraGrid.Views.Grid.GridView();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlReminderTexts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewReminderTexts)).BeginInit();
            this.SuspendLayout();
            // 
            // gridControlReminderTexts
            // 
            this.gridControlReminderTexts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControlReminderTexts.Location = new System.Drawing.Point(0, 0);
            this.gridControlReminderTexts.MainView = this.gridViewReminderTexts;
            this.gridControlReminderTexts.Name = "gridControlReminderTexts";
            this.gridControlReminderTexts.Size = new System.Drawing.Size(812, 305);
            this.gridControlReminderTexts.TabIndex = 1;
            this.gridControlReminderTexts.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewReminderTexts});
            // 
            // gridViewReminderTexts
            // 
            this.gridViewReminderTexts.GridControl = this.gridControlReminderTexts;
            this.gridViewReminderTexts.Name = "gridViewReminderTexts";
            // 
            // frmReminderTexts
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(812, 305);
            this.Controls.Add(this.gridControlReminderTexts);
            this.Name = "frmReminderTexts";
            this.Text = "Reminder Texts";
            ((System.ComponentModel.ISupportInitialize)(this.gridControlReminderTexts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewReminderTexts)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
