/*
 * Builds a reminder letter as plain text lines from four DataTables, then either shows it in a
 * read-only fixed-width text box or draws the same lines onto PDF pages. LetterLines reads only
 * the first row of the company, reminder and reminder-text tables, plus every invoice row, and
 * AddLines turns each value into indented lines. The tables and SettingsLocation must be set
 * before the form loads or CreatePDF is called, because both read them only then.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using PdfSharpCore.Drawing;
using PdfSharpCore.Pdf;

namespace CalleTix
{
    /// <summary>
    /// The reminder letter of one client: company block, client address, the reminder text's
    /// Heading and HeadingText, the client's invoices with their totals and the ClosingText.
    /// ShowDialog shows it; CreatePDF writes the same letter to SettingsLocation\PDF.
    /// </summary>
    public class frmReport : Form
    {
        /// <summary>
        /// Both the screen and the PDF use the same monospaced font, which keeps the padded columns
        /// aligned.
        /// </summary>
        private const string FontName = "DejaVu Sans Mono";
        private readonly TextBox textBoxLetter;

        public frmReport()
        {
            textBoxLetter = new TextBox { Dock = DockStyle.Fill, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Font = new Font(FontName, 9F) };
            Controls.Add(textBoxLetter);
            ClientSize = new Size(700, 600);
            Text = "Reminder";
            // The lines are filled at load rather than in the constructor, so the properties set
            // after construction are used; Select(0, 0) leaves the text unselected with the caret
            // at the start.
            Load += (sender, e) =>
            {
                textBoxLetter.Lines = LetterLines().ToArray();
                textBoxLetter.Select(0, 0);
            };
        }

        public DataTable DtCompany { get; set; }
        public DataTable DtReminders { get; set; }
        public DataTable DtInvoices { get; set; }
        public DataTable DtReminderTexts { get; set; }
        public string SettingsLocation { get; set; }

        /// <summary>The letter, one line per entry, laid out in a fixed-width font.</summary>
        internal List<string> LetterLines()
        {
            // Rows[0] must exist in each of these three tables or this throws; any further
            // reminder rows are ignored.
            DataRow company = DtCompany.Rows[0];
            DataRow client = DtReminders.Rows[0];
            DataRow text = DtReminderTexts.Rows[0];
            List<string> lines = new List<string>();
            AddLines(lines, "", company["CompanyName"], company["CompanyStreet"], company["CompanyStreet2"],
                     company["CompanyPostalCode"] + " " + company["CompanyCity"], company["CompanyTelephone"], company["CompanyFax"],
                     company["CompanyEmail"], company["CompanyWebsite"], company["CompanyVATNbr"], company["CompanyAccountNbr"],
                     company["CompanyIBANNbr"] + " " + company["CompanyBICNbr"]);
            lines.Add("");
            // The 44-space indent sets the client address off to the right of the company block.
            AddLines(lines, new string(' ', 44), client["Company"], client["Name"], client["Name2"], client["Street"],
                     client["Postcode"] + " " + client["City"], client["Country"]);
            lines.Add("");
            AddLines(lines, "", text["Heading"], "", text["HeadingText"], "");
            // Header and invoice rows share the widths 13, 10, 10 and 22; these are minimums, so a
            // longer value pushes the later columns to the right.
            lines.Add(string.Format("{0,-13} {1,-10} {2,-10} {3,-22} {4,12} {5,13}", "InvoiceDocNbr", "Date", "DueDate", "Description", "AmountToPay", "AmountExpired"));
            foreach (DataRow invoice in DtInvoices.Rows)
                lines.Add(string.Format("{0,-13} {1,-10} {2,-10} {3,-22} {4,12:N2} {5,13:N2}", invoice["InvoiceDocNbr"], invoice["Date"], invoice["DueDate"],
                                        invoice["Description"], invoice["AmountToPay"], invoice["AmountExpired"]));
            // 13+1+10+1+10+1+22+1 = 59 characters come before AmountToPay, and the 58-wide blank
            // plus one space also gives 59, so the totals stand under the two amount columns; N2
            // follows the current culture.
            lines.Add(string.Format("{0,-58} {1,12:N2} {2,13:N2}", "", client["InvoicesTotal"], client["InvoicesTotalExpired"]));
            lines.Add("");
            AddLines(lines, "", text["ClosingText"]);
            return lines;
        }

        /// <summary>Adds each value's lines with the indent; empty values are left out, "" adds a blank line.</summary>
        private static void AddLines(List<string> lines, string indent, params object[] values)
        {
            foreach (object value in values)
            {
                // Convert.ToString gives an empty string for null and DBNull, so those values add
                // nothing, and neither do whitespace-only ones; a joined pair such as postal code
                // and city that are both empty gives " ", which trims to nothing and is skipped.
                string block = Convert.ToString(value).Trim();
                // Only a value that is itself the empty string adds a blank line, which is how the
                // callers put spacing inside a block.
                if (value is string && (string)value == "") lines.Add("");
                else if (block.Length > 0)
                    foreach (string line in block.Replace("\r\n", "\n").Split('\n')) lines.Add(indent + line);
            }
        }

        /// <summary>Writes the letter as SettingsLocation\PDF\fileName, the folder made when missing.</summary>
        public void CreatePDF(string fileName)
        {
            string folder = SettingsLocation + @"\" + @"PDF";
            Directory.CreateDirectory(folder);
            PdfDocument document = new PdfDocument();
            XFont font = new XFont(FontName, 8);
            XGraphics graphics = null;
            double y = 0;
            foreach (string line in LetterLines())
            {
                // Because of short-circuiting, the last page is looked at only once one exists; a
                // new page starts when y passes 50 points above the page bottom, e.g. a page 842
                // points high takes lines at 50, 61, … up to 787, which is 68 lines.
                if (graphics == null || y > document.Pages[document.PageCount - 1].Height.Point - 50)
                {
                    // Each page gets its own XGraphics, and y restarts at the 50-point top margin.
                    graphics = XGraphics.FromPdfPage(document.AddPage());
                    y = 50;
                }
                graphics.DrawString(line, font, XBrushes.Black, new XPoint(40, y));
                // 11 points of line spacing for the 8-point font.
                y += 11;
            }
            document.Save(folder + @"\" + fileName);
        }
    }
}
