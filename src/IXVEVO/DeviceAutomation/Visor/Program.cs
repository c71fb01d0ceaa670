/*
 * Entry point of the Visor Windows Forms tool. It reads an optional device address and admin
 * password from the command line, and passes them to the main form only when both are non-empty;
 * otherwise it opens the form with no arguments.
 */
using System;
using System.Windows.Forms;
using Mono.Options;

namespace IXVEVO.DeviceAutomation.Visor
{
    internal static class Program
    {
        [STAThread]
        public static void Main(string[] args)
        {
            string address = String.Empty;
            string adminpass = String.Empty;
            OptionSet optionSet = new OptionSet
            {
                { "i|ip=", s => address = s },
                { "p|adminpass=", s => adminpass = s }
            };
            // Arguments that match neither option are returned by Parse and ignored here.
            optionSet.Parse(args);

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            if (!String.IsNullOrEmpty(address) && !String.IsNullOrEmpty(adminpass))
            {
                Application.Run(new MainForm(address, adminpass));
            }
            else
            {
                Application.Run(new MainForm());
            }
        }
    }
}
