/*
 * Exercises CalleTix end to end through its forms, with each test working on a fresh copy of the
 * sample folder, so files one test deletes or rewrites never reach another. Most tests build
 * frmMain from a language code and the path of Reminders.xml. They press buttons with Ui.Click and
 * assert on the message-box texts that Ui.Run collects, on grid cell values and on files written
 * into the folder. Sent and test mails are checked against what the local SMTP server stored after
 * a start time, and later starts of frmMain check what earlier actions saved.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Xpo;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraTab;
using Xunit;

namespace CalleTix.Tests
{
    // Needs Xvfb and the SMTP stand-in (SMTP_PORT, SMTP_MAILDIR), as the README's test command starts them.
    public class StartTests
    {
        [Fact]
        public void FewerThanTwoArgumentsShowTheMessageAndExit()
        {
            // Given only the language code, the program is expected to show a box titled CalleTix
            // and, once that box is clicked, to exit with code 0.
            Assert.Equal(0, Ui.RunExeAnsweringOneWindow("NL", "CalleTix"));
        }

        [Fact]
        public void MissingReminderTextsShowTheMessageAndExit()
        {
            string folder = Ui.SampleFolder();
            // With the reminder texts file deleted, the program must still show one box and exit
            // normally.
            File.Delete(Path.Combine(folder, "PAReminderTexts.XML"));
            // The path is quoted so it stays a single argument even if the temporary folder
            // contains spaces.
            Assert.Equal(0, Ui.RunExeAnsweringOneWindow("NL \"" + folder + "/Reminders.xml\"", "CalleTix"));
        }

        [Fact]
        public void RemindersTabListsEachClientWithTotalsAndTickBoxFirst()
        {
            using (frmMain main = new frmMain(new[] { "NL", Ui.SampleFolder() + "/Reminders.xml" }))
            {
                GridView view = Ui.Get<GridView>(main, "gridViewReminders");
                // The sample holds four clients; row 0 carries its totals as doubles, the highest
                // reminder number as an int, status Queued and an unticked box.
                Assert.Equal(4, view.DataRowCount);
                Assert.Equal(new object[] { "C001", 350.5, 230.75, 2, "Queued", false },
                             new[] { "ClientCode", "InvoicesTotal", "InvoicesTotalExpired", "MaxReminderNbr", "Status", "Selected" }.Select(field => view.GetRowCellValue(0, field)));
                // The column checks go through the single DataGridView that the GridControl holds
                // among its child controls.
                DataGridView grid = Ui.Get<DevExpress.XtraGrid.GridControl>(main, "gridControlReminders").Controls.OfType<DataGridView>().Single();
                // The tick box must be displayed first and be the only editable column, so a user
                // can select rows but cannot change amounts or statuses.
                Assert.Equal("Selected", grid.Columns.Cast<DataGridViewColumn>().Single(column => column.DisplayIndex == 0).DataPropertyName);
                Assert.Equal(new[] { "Selected" }, grid.Columns.Cast<DataGridViewColumn>().Where(column => !column.ReadOnly).Select(column => column.DataPropertyName));
            }
        }

        [Fact]
        public void SettingsModeOffersOnlySettingsMailTextsAndClose()
        {
            // A third argument, Settings, limits the buttons to the configuration ones.
            using (frmMain main = new frmMain(new[] { "NL", Ui.SampleFolder() + "/Reminders.xml", "Settings" }))
            {
                // Visible reports true only once the form itself is shown, so without Show every
                // button would read false.
                main.Show();
                Assert.Equal(new[] { false, false, false, true, true, true },
                             new[] { "simpleButtonSend", "simpleButtonReport", "simpleButtonReminderTexts", "simpleButtonSettings", "simpleButtonMailTexts", "simpleButtonClose" }
                                 .Select(name => Ui.Get<Control>(main, name).Visible));
            }
        }
    }

    public class SendTests
    {
        /// <summary>
        /// Ticks the given view rows by setting their Selected cells; the caller owns and disposes
        /// the returned form.
        /// </summary>
        private static frmMain Tick(string folder, params int[] rows)
        {
            frmMain main = new frmMain(new[] { "NL", folder + "/Reminders.xml" });
            foreach (int row in rows) Ui.Get<GridView>(main, "gridViewReminders").SetRowCellValue(row, "Selected", true);
            return main;
        }

        [Fact]
        public void SendMailsThePdfWithTheSavedMailTextAndRecordsTheHistoryThatANewStartShowsMasked()
        {
            string folder = Ui.SampleFolder();
            // Mail settings are saved first; without them, sending stops with the warning tested
            // further down.
            Ui.SaveMailSettings(folder);
            // A German text for the second reminder only: C004 at its first reminder has no text at or below it.
            string texts = Path.Combine(folder, "PAReminderTexts.XML");
            // The new element is inserted right before the closing root tag, so it becomes the
            // last text in the file.
            File.WriteAllText(texts, File.ReadAllText(texts).Replace("</PAReminderTexts>", "<PAReminderText><ReminderNbr>2</ReminderNbr><Language>DE</Language></PAReminderText></PAReminderTexts>"));
            // Taken before sending so that MailsSince returns only this test's mails.
            DateTime start = DateTime.UtcNow;
            // Rows 0, 2 and 3 are ticked; row 1 is left out and must keep its Queued status.
            using (frmMain main = Tick(folder, 0, 2, 3))
            {
                // The Dutch subject is edited and saved before sending, so the mail shows whether
                // sending reads the saved text.
                Ui.Run(() => Ui.Click(main, "simpleButtonMailTexts"), form =>
                {
                    Ui.Get<TextEdit>(form, "textEditSubjectNL").Text = "Aanmaning bewerkt";
                    Ui.Click(form, "simpleButtonSave");
                });
                // No box may appear: the missing text for row 3 is reported in its Status cell,
                // while the other ticked rows are still sent.
                Assert.Empty(Ui.Run(() => Ui.Click(main, "simpleButtonSend")));
                GridView view = Ui.Get<GridView>(main, "gridViewReminders");
                Assert.Equal(new object[] { "Sent", "Queued", "Sent", "There is no reminder text for nbr: 1 in the language: DE" },
                             Enumerable.Range(0, 4).Select(row => view.GetRowCellValue(row, "Status")));
            }
            // There is one PDF per sent mail; sorting by name gives a stable order, and the second
            // name is the one the history ties to the first client.
            string[] pdfs = Directory.GetFiles(Path.Combine(folder, "PDF")).Select(Path.GetFileName).OrderBy(name => name).ToArray();
            Assert.Equal(2, pdfs.Length);
            // %PDF is the header every PDF file starts with.
            Assert.StartsWith("%PDF", File.ReadAllText(Path.Combine(folder, "PDF", pdfs[1])));
            List<string> mails = Ui.MailsSince(start);
            // Exactly one stored mail goes to the first client's address, carrying the edited
            // subject and the PDF as a named attachment.
            string mail = mails.Single(text => text.Contains("jan@peeters.example"));
            Assert.Contains("Subject: Aanmaning bewerkt", mail);
            // Quotes are removed so the name matches whether or not the header quotes it.
            Assert.Contains("name=" + pdfs[1], mail.Replace("\"", ""));
            Assert.Single(mails, text => text.Contains("marie@dupont.example"));

            // A new start reads the saved history: two entries, the first in clear with its PDF
            // name, and the second, for client code 1003, with company, mail address and PDF name
            // masked as XXXXX.
            using (frmMain again = new frmMain(new[] { "EN", folder + "/Reminders.xml" }))
            {
                GridView history = Ui.Get<GridView>(again, "gridViewGDPR");
                Assert.Equal(2, history.DataRowCount);
                Assert.Equal(new object[] { "C001", "Bakkerij Peeters", pdfs[1], "Sent" },
                             new[] { "ClientCode", "Company", "PDFFileName", "Status" }.Select(field => history.GetRowCellValue(0, field)));
                Assert.Equal(new object[] { "1003", "XXXXX", "XXXXX", "XXXXX" },
                             new[] { "ClientCode", "Company", "Email", "PDFFileName" }.Select(field => history.GetRowCellValue(1, field)));
            }
        }

        [Fact]
        public void SendWithoutMailSettingsWarnsInTheLanguage()
        {
            // The warning is in Dutch because the form was started with NL, and the ticked row
            // stays Queued.
            using (frmMain main = Tick(Ui.SampleFolder(), 0))
            {
                Assert.Equal(new[] { "Gelieve eerst de mailserver in te stellen." }, Ui.Run(() => Ui.Click(main, "simpleButtonSend")));
                Assert.Equal("Queued", Ui.Get<GridView>(main, "gridViewReminders").GetRowCellValue(0, "Status"));
            }
        }
    }

    public class ReportTests
    {
        /// <summary>
        /// Makes the given row current, clicks Report and returns the message-box texts; letter
        /// holds the report's text, or null when no report form opened.
        /// </summary>
        private static List<string> ReportOfFocusedRow(frmMain main, int row, out string letter)
        {
            string shown = null;
            DataGridView grid = Ui.Get<DevExpress.XtraGrid.GridControl>(main, "gridControlReminders").Controls.OfType<DataGridView>().Single();
            // The form is shown first so the grid is bound and has rows before one is made
            // current.
            main.Show();
            grid.CurrentCell = grid.Rows[row].Cells[1];
            List<string> messages = Ui.Run(() => Ui.Click(main, "simpleButtonReport"), form =>
            {
                // The letter is read from the report's only TextBox, and the form is closed so the
                // click can return.
                shown = form.Controls.OfType<TextBox>().Single().Text;
                form.Close();
            });
            // Copied here because an out parameter cannot be assigned inside a lambda.
            letter = shown;
            return messages;
        }

        [Fact]
        public void ReportShowsTheLetterWithTheHighestTextBelowAMissingNumber()
        {
            // Row 1 is expected to get the letter headed Second reminder, with its client, an
            // invoice number, the company name and the closing text.
            using (frmMain main = new frmMain(new[] { "EN", Ui.SampleFolder() + "/Reminders.xml" }))
            {
                string letter;
                Assert.Empty(ReportOfFocusedRow(main, 1, out letter));
                Assert.Contains("Second reminder", letter);
                Assert.Contains("Smith Ltd", letter);
                Assert.Contains("2026/0099", letter);
                Assert.Contains("SELBENOR NV", letter);
                Assert.Contains("Kind regards", letter);
            }
        }

        [Fact]
        public void ReportWithoutATextForTheLanguageWarns()
        {
            using (frmMain main = new frmMain(new[] { "EN", Ui.SampleFolder() + "/Reminders.xml" }))
            {
                string letter;
                // Row 3's client needs a German text for reminder 1, which the sample lacks, so
                // only the warning appears and no letter opens.
                Assert.Equal(new[] { "There is no reminder text for nbr: 1 in the language: DE" }, ReportOfFocusedRow(main, 3, out letter));
                Assert.Null(letter);
            }
        }

        [Fact]
        public void HistoryReportOfAMaskedClientFindsNoPdf()
        {
            string folder = Ui.SampleFolder();
            // XPO is pointed at the history file in this test's folder, creating the file and
            // schema when missing, so the saved entry lands where the new frmMain is expected to
            // read it.
            XpoDefault.DataLayer = XpoDefault.GetDataLayer("XpoProvider=XmlDataSet;Data Source=" + folder + "/PAReminderHistory.XML", DevExpress.Xpo.DB.AutoCreateOption.DatabaseAndSchema);
            clsMailHistory entry = new clsMailHistory();
            // Every public field gets "x", and then the code is set to 1003, whose details the
            // history shows masked.
            foreach (var field in typeof(clsMailHistory).GetFields()) field.SetValue(entry, "x");
            entry.ClientCode = "1003";
            entry.Save();
            using (frmMain main = new frmMain(new[] { "EN", folder + "/Reminders.xml" }))
            {
                main.Show();
                // Tab index 1 holds the history, so Report works on a history row rather than a
                // reminder.
                Ui.Get<XtraTabControl>(main, "xtraTabControl1").SelectedTabPageIndex = 1;
                Assert.Equal(new[] { "PDF not found" }, Ui.Run(() => Ui.Click(main, "simpleButtonReport")));
            }
        }

        [Fact]
        public void ReminderTextsShowEveryTextReadOnly()
        {
            using (frmMain main = new frmMain(new[] { "EN", Ui.SampleFolder() + "/Reminders.xml" }))
            {
                int rows = 0;
                bool editable = true;
                Ui.Run(() => Ui.Click(main, "simpleButtonReminderTexts"), form =>
                {
                    DataGridView grid = Ui.Get<DevExpress.XtraGrid.GridControl>(form, "gridControlReminderTexts").Controls.OfType<DataGridView>().Single();
                    rows = grid.Rows.Count;
                    editable = grid.Columns.Cast<DataGridViewColumn>().Any(column => !column.ReadOnly);
                    form.Close();
                });
                // Five texts are expected, and none of them in an editable column.
                Assert.Equal(5, rows);
                Assert.False(editable);
            }
        }
    }

    public class SettingsAndTextsTests
    {
        /// <summary>
        /// SettingsLocation is set before Show, so the form loads the settings of the test's
        /// folder.
        /// </summary>
        private static frmSettings OpenSettings(string folder)
        {
            frmSettings settings = new frmSettings { SettingsLocation = folder };
            settings.Show();
            return settings;
        }

        [Fact]
        public void SettingsAreSavedWithUserAndPasswordEncryptedAndLoadedAgain()
        {
            string folder = Ui.SampleFolder();
            using (frmSettings settings = OpenSettings(folder))
            {
                Ui.Get<TextEdit>(settings, "textEditMailFrom").EditValue = "accounts@selbenor.test";
                Ui.Get<TextEdit>(settings, "textEditMailServer").EditValue = "127.0.0.1";
                Ui.Get<TextEdit>(settings, "textEditMailServerPort").EditValue = "2525";
                Ui.Get<TextEdit>(settings, "textEditUsername").EditValue = "user";
                Ui.Get<TextEdit>(settings, "textEditPassword").EditValue = "secret";
                Assert.Equal(new[] { "Settings Saved" }, Ui.Run(() => Ui.Click(settings, "simpleButtonSaveSettings")));
            }
            string stored = File.ReadAllText(Path.Combine(folder, "PARSettings.xml"));
            // Neither the password nor the user name may be stored in clear; the angle brackets
            // make the second check look for element text that is exactly user.
            Assert.DoesNotContain("secret", stored);
            Assert.DoesNotContain(">user<", stored);
            using (frmSettings settings = OpenSettings(folder))
            {
                // Read back, the port comes as the int 2525, although it was entered as text.
                Assert.Equal(new object[] { "127.0.0.1", 2525, "user", "secret" },
                             new[] { "textEditMailServer", "textEditMailServerPort", "textEditUsername", "textEditPassword" }.Select(name => Ui.Get<TextEdit>(settings, name).EditValue));
            }
        }

        [Fact]
        public void SettingsWithAnEmptyFieldAreNotSaved()
        {
            string folder = Ui.SampleFolder();
            using (frmSettings settings = OpenSettings(folder))
            {
                Ui.Get<TextEdit>(settings, "textEditMailServer").EditValue = "127.0.0.1";
                // Only the server is filled in, so the save stops at the empty user name.
                Assert.Equal(new[] { "Username is empty\r\nsave cancelled" }, Ui.Run(() => Ui.Click(settings, "simpleButtonSaveSettings")));
            }
            using (frmSettings settings = OpenSettings(folder))
            {
                Ui.Get<TextEdit>(settings, "textEditMailServer").EditValue = "127.0.0.1";
                Ui.Get<TextEdit>(settings, "textEditMailServerPort").EditValue = "abc";
                Ui.Get<TextEdit>(settings, "textEditUsername").EditValue = "user";
                Ui.Get<TextEdit>(settings, "textEditPassword").EditValue = "secret";
                // With every field filled in, a non-numeric port still cancels the save.
                Assert.Equal(new[] { "Mailserver Port is not a number\r\nsave cancelled" }, Ui.Run(() => Ui.Click(settings, "simpleButtonSaveSettings")));
            }
            // Neither attempt may have written the server address to the file.
            Assert.DoesNotContain("127.0.0.1", File.ReadAllText(Path.Combine(folder, "PARSettings.xml")));
        }

        [Fact]
        public void UnparsablePortFallsBackTo25()
        {
            string folder = Ui.SampleFolder();
            Ui.SaveMailSettings(folder);
            clsSettingsXML settings = new clsSettingsXML { SettingsLocation = folder };
            // The instance is made before the static SetSetting call, which then overwrites the
            // stored port with text that is not a number.
            clsSettingsXML.SetSetting("//MailSettings/ServerPort", "abc");
            string from = null, server = null, user = null, password = null;
            int port = 0;
            // secure starts as true, so the assertion shows that GetSettings replaced it with the
            // saved false.
            bool secure = true;
            settings.GetSettings(ref from, ref server, ref port, ref user, ref password, ref secure);
            Assert.Equal(25, port);
            Assert.False(secure);
        }

        [Fact]
        public void TestMailReachesToAndBcc()
        {
            string folder = Ui.SampleFolder();
            Ui.SaveMailSettings(folder);
            DateTime start = DateTime.UtcNow;
            using (frmSettings settings = OpenSettings(folder))
            {
                Ui.Get<TextEdit>(settings, "textEditMailTo").EditValue = "to@client.test";
                Ui.Get<TextEdit>(settings, "textEditMailBCC").EditValue = "bcc@client.test";
                Ui.Get<TextEdit>(settings, "textEditMailSubject").EditValue = "Test mail";
                Ui.Get<TextEdit>(settings, "textEditMailText").EditValue = "Hello";
                Assert.Empty(Ui.Run(() => Ui.Click(settings, "simpleButtonSendMail")));
            }
            string mail = Ui.MailsSince(start).Single(text => text.Contains("Subject: Test mail"));
            // The stored mail's X-RcptTo line lists both envelope recipients, while the message
            // itself carries no Bcc header, so the BCC address is reached without being shown.
            Assert.Contains("X-RcptTo: to@client.test, bcc@client.test", mail);
            Assert.DoesNotContain("Bcc:", mail);
        }

        [Fact]
        public void TestMailToAnInvalidAddressIsRefused()
        {
            string folder = Ui.SampleFolder();
            Ui.SaveMailSettings(folder);
            using (frmSettings settings = OpenSettings(folder))
            {
                Ui.Get<TextEdit>(settings, "textEditMailTo").EditValue = "not an address";
                // A To value that is not a mail address stops the test mail with this box.
                Assert.Equal(new[] { "Mail to invalid email address" }, Ui.Run(() => Ui.Click(settings, "simpleButtonSendMail")));
            }
        }

        [Fact]
        public void MailTextsAreCreatedEditedAndSavedWithLineBreaks()
        {
            string folder = Ui.SampleFolder();
            using (frmMain main = new frmMain(new[] { "EN", folder + "/Reminders.xml" }))
            {
                Ui.Run(() => Ui.Click(main, "simpleButtonMailTexts"), form =>
                {
                    // Before any edit, the English subject reads Reminder.
                    Assert.Equal("Reminder", Ui.Get<TextEdit>(form, "textEditSubjectEN").Text);
                    // The text mixes a line break with <, > and &, all of which must survive being
                    // written to the XML file and read back.
                    Ui.Get<MemoEdit>(form, "memoEditEN").Text = "Dear client," + Environment.NewLine + "see the <attachment> & pay.";
                    Ui.Click(form, "simpleButtonSave");
                });
            }
            clsMailTexts texts = new clsMailTexts();
            texts.ReadXML(Path.Combine(folder, "PAReminderMailTexts.xml"));
            Assert.Equal("Dear client," + Environment.NewLine + "see the <attachment> & pay.", texts.StMailTextMessageEN);
            // The Dutch subject was left alone and keeps its sample value.
            Assert.Equal("Aanmaning", texts.StMailTextSubjectNL);
        }
    }

    public class RuleTests
    {
        [Fact]
        public void TotalsAndHighestReminderNumberPerClientWithQuoteAndDecimalCommas()
        {
            string file = Path.Combine(Ui.SampleFolder(), "Quote.xml");
            // The apostrophe in the client code and the comma decimals check that parsing and
            // per-client lookups cope with both; C2 has an empty invoice list and C3 has none at
            // all.
            File.WriteAllText(file, "<CalleTix><PACompany/><PAReminder><ClientCode>O'Neil</ClientCode><RemindedInvoices>" +
                "<RemindedInvoice Nbr=\"1\"><ReminderNbr>3</ReminderNbr><AmountExpired>10,25</AmountExpired><AmountToPay>100,5</AmountToPay></RemindedInvoice>" +
                "<RemindedInvoice Nbr=\"2\"><ReminderNbr>1</ReminderNbr><AmountExpired>0</AmountExpired><AmountToPay>20,25</AmountToPay></RemindedInvoice>" +
                "</RemindedInvoices></PAReminder><PAReminder><ClientCode>C2</ClientCode><RemindedInvoices/></PAReminder><PAReminder><ClientCode>C3</ClientCode></PAReminder></CalleTix>");
            clsReminders reminders = new clsReminders();
            reminders.ReadXML(file);
            reminders.InitDataTables();
            // For O'Neil: 100,5 + 20,25 = 120.75 to pay, 10,25 + 0 = 10.25 expired, and the
            // highest of reminder numbers 3 and 1 is 3.
            Assert.Equal(new object[] { 120.75, 10.25, 3 }, new[] { "InvoicesTotal", "InvoicesTotalExpired", "MaxReminderNbr" }.Select(column => reminders.DtReminders.Rows[0][column]));
            // Clients without invoices get zero totals and reminder number 0.
            Assert.Equal(new object[] { 0.0, 0.0, 0 }, new[] { "InvoicesTotal", "InvoicesTotalExpired", "MaxReminderNbr" }.Select(column => reminders.DtReminders.Rows[1][column]));
            Assert.Equal(new object[] { 0.0, 0.0, 0 }, new[] { "InvoicesTotal", "InvoicesTotalExpired", "MaxReminderNbr" }.Select(column => reminders.DtReminders.Rows[2][column]));
        }

        [Fact]
        public void GdprCipherRoundTripsAndEncipheredCodesAreReadBack()
        {
            clsGDPR gdpr = new clsGDPR();
            // A code that mixes digits, letters of both cases and a dash must change when
            // enciphered and come back unchanged.
            string enciphered = gdpr.Encrypt("C0-01x");
            Assert.NotEqual("C0-01x", enciphered);
            Assert.Equal("C0-01x", gdpr.Decrypt(enciphered));
            string file = Path.Combine(Ui.SampleFolder(), "GDPR.xml");
            File.WriteAllText(file, "<GDPRClients><GDPRClient><ClientCode>" + enciphered + "</ClientCode></GDPRClient><GDPRClient><ClientCode>1003</ClientCode></GDPRClient></GDPRClients>");
            gdpr.ReadXML(file);
            // The file may hold codes enciphered or plain: the enciphered one is read back
            // deciphered, and 1003 as it stands.
            Assert.Equal(new object[] { "C0-01x", "1003" }, gdpr.GDPRClientsList.Cast<object>());
        }
    }
}
