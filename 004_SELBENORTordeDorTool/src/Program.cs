using System;
using System.Windows.Forms;

namespace SELBENOR.TordeDorTool
{
    static class Program
    {
        /// <summary>
        /// No arguments: the form. Otherwise &lt;topic&gt; &lt;exportfile&gt; &lt;datafile&gt; [&lt;username&gt; &lt;password&gt;]
        /// for the unattended form.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            if (args.Length == 0)
                Application.Run(new FormExport());
            else
                Application.Run(new FormExport(true, int.Parse(args[0]), args[1], args[2], args.Length > 3 ? args[3] : string.Empty, args.Length > 4 ? args[4] : string.Empty));
        }
    }
}
