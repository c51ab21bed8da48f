/*
 * Lets the user edit a mail subject and text for each of four language tabs (NL, FR, EN, DE) and
 * store them in an XML file in a working folder. A caller sets WorkingFolder, then calls
 * InitMailTexts, which builds a clsMailTexts, calls CreateDefaultXML and ReadXML on the file, and
 * copies its eight values into the editors. Save copies the editors back into the same object,
 * writes it to the same path and closes the form.
 */
using System;
using System.Windows.Forms;

namespace CalleTix
{
    public partial class frmMailTexts : Form
    {
        /// <summary>
        /// Must be set through WorkingFolder before InitMailTexts runs, since every file path is
        /// this value plus "\\PAReminderMailTexts.xml".
        /// </summary>
        private string mWorkingFolder;
        private clsMailTexts _clsMailTexts;

        public frmMailTexts()
        {
            InitializeComponent();
        }

        private void simpleButtonClose_Click(object sender, EventArgs e)
        {
            // Close this form
            this.Close();
        }

        public void InitMailTexts()
        {
            _clsMailTexts = new clsMailTexts();
            _clsMailTexts.CreateDefaultXML(mWorkingFolder + "\\PAReminderMailTexts.xml");
            _clsMailTexts.ReadXML(mWorkingFolder + "\\PAReminderMailTexts.xml");

            textEditSubjectNL.Text = _clsMailTexts.StMailTextSubjectNL;
            memoEditNL.Text = _clsMailTexts.StMailTextMessageNL;

            textEditSubjectFR.Text = _clsMailTexts.StMailTextSubjectFR;
            memoEditFR.Text = _clsMailTexts.StMailTextMessageFR;

            textEditSubjectEN.Text = _clsMailTexts.StMailTextSubjectEN;
            memoEditEN.Text = _clsMailTexts.StMailTextMessageEN;

            textEditSubjectDE.Text = _clsMailTexts.StMailTextSubjectDE;
            memoEditDE.Text = _clsMailTexts.StMailTextMessageDE;
        }

        public string WorkingFolder
        {
            get
            {
                return mWorkingFolder;
            }
            set
            {
                mWorkingFolder = value;
            }
        }

        /// <summary>
        /// Reuses the object from InitMailTexts, so that call must come first; Close leaves without
        /// writing any edits.
        /// </summary>
        private void simpleButtonSave_Click(object sender, EventArgs e)
        {
            _clsMailTexts.StMailTextSubjectNL = textEditSubjectNL.Text;
            _clsMailTexts.StMailTextMessageNL = memoEditNL.Text;

            _clsMailTexts.StMailTextSubjectFR = textEditSubjectFR.Text;
            _clsMailTexts.StMailTextMessageFR = memoEditFR.Text;

            _clsMailTexts.StMailTextSubjectEN = textEditSubjectEN.Text;
            _clsMailTexts.StMailTextMessageEN = memoEditEN.Text;

            _clsMailTexts.StMailTextSubjectDE = textEditSubjectDE.Text;
            _clsMailTexts.StMailTextMessageDE = memoEditDE.Text;

            _clsMailTexts.WriteXML(mWorkingFolder + "\\PAReminderMailTexts.xml");

            this.Close();
        }
    }
}
