/*
 * Runs the main form with the command-line arguments until it closes.
 */
using System;
using System.Windows.Forms;

namespace CalleTix
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.Run(new frmMain(args));
        }
    }
}
