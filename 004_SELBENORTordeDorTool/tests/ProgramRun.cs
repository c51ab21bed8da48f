/*
 * Runs the tool's Main inside a separate application domain and drives its forms from a Windows
 * Forms timer on the same thread. Start creates the domain and a ProgramRun inside it, then calls
 * Run through the proxy. Run starts the timer and blocks in ExecuteAssembly until Main returns. On
 * each tick, Answer records and closes message boxes and hands the field list to Drive once. Drive
 * fills the form, records what it shows and closes it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace SELBENORTordeDorTool.Tests
{
    /// <summary>
    /// Runs SELBENORTordeDorTool.exe's own Main with arguments in a fresh application domain, from a
    /// copy of the build in a temporary folder (its ConfigTool.xml and DSN file land there). A timer
    /// in the program's message loop reads and answers message boxes; on the export form it sets
    /// the given fields ("field=value"), notes the topics and the marked fields, then clicks Export
    /// and closes the form if it is still open.
    /// </summary>
    public class ProgramRun : MarshalByRefObject
    {
        public readonly List<string> Lines = new List<string>();
        private string[] fields;
        private bool export;

        public static List<string> Start(string[] args, bool export, params string[] fields)
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
            foreach (string file in Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory).Where(file => file.EndsWith(".dll") || file.EndsWith(".exe") || file.EndsWith(".config")))
                File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
            // Pointing ConfigurationFile at the tool's config makes the tool read its own settings
            // rather than the test assembly's.
            AppDomain domain = AppDomain.CreateDomain("tool", null, new AppDomainSetup { ApplicationBase = folder, ConfigurationFile = Path.Combine(folder, "SELBENORTordeDorTool.exe.config") });
            try
            {
                // ProgramRun derives from MarshalByRefObject, so this is a proxy and Run executes
                // in the new domain. Its list is returned before the finally unloads the domain.
                ProgramRun run = (ProgramRun)domain.CreateInstanceFromAndUnwrap(Path.Combine(folder, "SELBENORTordeDorTool.Tests.dll"), typeof(ProgramRun).FullName);
                return run.Run(Path.Combine(folder, "SELBENORTordeDorTool.exe"), args, export, fields);
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        public List<string> Run(string exe, string[] args, bool export, string[] fields)
        {
            this.export = export;
            this.fields = fields;
            // A Windows Forms timer ticks only while a message loop runs on this thread. That is
            // the loop Main starts, plus the modal loop of any message box.
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += Answer;
            timer.Start();
            AppDomain.CurrentDomain.ExecuteAssembly(exe, args);
            timer.Dispose();
            return Lines;
        }

        private static object Field(object owner, string name)
        {
            return owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        private void Answer(object sender, EventArgs e)
        {
            // Works on a copy, because closing a form changes the collection while it is being
            // walked.
            foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
            {
                if (form.GetType().Name == "MessageBoxForm")
                {
                    Lines.Add((string)Field(form, "msgbox_text"));
                    form.Close();
                }
                else if (fields != null)
                {
                    // Clearing fields before driving stops later ticks, including those inside
                    // message boxes that Drive opens, from driving again. BeginInvoke lets this
                    // tick return first.
                    string[] set = fields;
                    fields = null;
                    form.BeginInvoke(new Action(() => Drive(form, set)));
                }
            }
        }

        private void Drive(Form form, string[] set)
        {
            foreach (string field in set)
            {
                // Splits at the first '=' only, so a value may itself contain '='.
                string[] pair = field.Split(new[] { '=' }, 2);
                object control = Field(form, pair[0]);
                if (control is DevExpress.XtraEditors.LookUpEdit) ((DevExpress.XtraEditors.LookUpEdit)control).EditValue = int.Parse(pair[1]);
                else ((Control)control).Text = pair[1];
            }
            ComboBox topics = (ComboBox)Field(form, "lookUpEditAvailableExportTopics");
            Lines.Add("topics: " + string.Join(",", topics.Items.Cast<object>().Select(topics.GetItemText)));
            if (export)
            {
                // Invoking the protected OnClick makes the button raise Click as a user's click
                // would.
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Field(form, "simpleButtonExport"), new object[] { EventArgs.Empty });
                Lines.Add(form.Visible ? "open" : "closed");
            }
            // An editor counts as marked only when its error text is exactly "Mandatory!". The
            // five names are checked in a fixed order.
            ErrorProvider marks = (ErrorProvider)Field(Field(form, "dxValidationProvider"), "errorProvider");
            Lines.Add("marked: " + string.Join(",", new[] { "lookUpEditAvailableExportTopics", "buttonEditExportFile", "buttonEditDatafileLocation", "textEditUsername", "textEditPassword" }
                                                    .Where(name => marks.GetError((Control)Field(form, name)) == "Mandatory!")));
            // Closing ends Main's message loop so ExecuteAssembly returns. An unattended export
            // may already have disposed the form.
            if (!form.IsDisposed) form.Close();
        }
    }
}
