using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CalleTix.Tests
{
    /// <summary>
    /// Drives the program's windows the way a user would: an action (a click) runs while a timer
    /// reads and answers every message box and hands every other new window to onForm.
    /// </summary>
    static class Ui
    {
        public static List<string> Run(Action action, Action<Form> onForm = null)
        {
            List<string> messages = new List<string>();
            HashSet<Form> seen = new HashSet<Form>(Application.OpenForms.Cast<Form>());
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (sender, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (form.GetType().Name == "MessageBoxForm")
                    {
                        messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form));
                        form.Close();
                    }
                    else if (seen.Add(form) && onForm != null)
                        form.BeginInvoke(new Action(() => onForm(form)));
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Dispose(); }
            return messages;
        }

        /// <summary>A private control or field of a form, by its name in the form's code.</summary>
        public static T Get<T>(object owner, string name)
        {
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public).GetValue(owner);
        }

        public static void Click(object owner, string button)
        {
            typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Get<Control>(owner, button), new object[] { EventArgs.Empty });
        }

        /// <summary>A copy of the sample folder of stubs/tordedor/calletix.</summary>
        public static string SampleFolder()
        {
            string folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
            string samples = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "tordedor", "calletix");
            foreach (string file in Directory.GetFiles(samples)) File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
            return folder;
        }

        /// <summary>Saves the mail settings of the SMTP stand-in that the README's test command starts.</summary>
        public static void SaveMailSettings(string folder)
        {
            new clsSettingsXML { SettingsLocation = folder }.SaveSettings("accounts@selbenor.test", "127.0.0.1", SmtpPort, "user", "secret", false);
        }

        public static int SmtpPort { get { return int.Parse(Environment.GetEnvironmentVariable("SMTP_PORT") ?? "18025"); } }

        /// <summary>The mails the SMTP stand-in stored since the given time, as raw text.</summary>
        public static List<string> MailsSince(DateTime start)
        {
            string maildir = Path.Combine(Environment.GetEnvironmentVariable("SMTP_MAILDIR") ?? "/tmp/calletix-maildir", "new");
            return Directory.GetFiles(maildir).Where(file => File.GetLastWriteTimeUtc(file) >= start.AddSeconds(-1))
                            .Select(File.ReadAllText).ToList();
        }

        /// <summary>Runs CalleTix.exe and clicks OK in the message box that it shows first.</summary>
        public static int RunExeAnsweringOneWindow(string arguments, string expectedTitle)
        {
            ProcessStartInfo info = new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CalleTix.exe") + "\" " + arguments) { UseShellExecute = false };
            using (Process program = Process.Start(info))
            {
                // A box that is still being laid out when it first shows can miss the click, so it is clicked again.
                for (int click = 0; click < 3 && !program.WaitForExit(click * 10000); click++)
                {
                    string[] geometry = Xdotool("search --sync --onlyvisible --name \"^" + expectedTitle + "$\" getwindowgeometry --shell").Split('\n');
                    Func<string, int> value = key => int.Parse(geometry.Single(line => line.StartsWith(key + "=")).Substring(key.Length + 1));
                    Xdotool(string.Format("mousemove --window {0} {1} {2} click 1", value("WINDOW"), value("WIDTH") / 2, value("HEIGHT") - 22));
                }
                bool exited = program.WaitForExit(30000);
                if (!exited) program.Kill();
                Assert.True(exited);
                return program.ExitCode;
            }
        }

        /// <summary>Runs xdotool again while it fails, as it can on a busy display (no connection, a window not yet there).</summary>
        private static string Xdotool(string arguments)
        {
            while (true)
                using (Process xdotool = Process.Start(new ProcessStartInfo("xdotool", arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
                {
                    string output = xdotool.StandardOutput.ReadToEnd().Trim();
                    xdotool.WaitForExit();
                    if (xdotool.ExitCode == 0) return output;
                }
        }
    }
}
