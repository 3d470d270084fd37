/*
 * Supplies application facts and UI helpers for the desktop host: the version and name from the
 * entry assembly, the base directory, a dispatcher flush and a report dialog with one retry.
 */
using System;
using System.Globalization;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;
using VALNOTEC.Config.Two.Desktop.Views;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class ApplicationDesktopService : IApplicationService
    {
        public string GetVerion()
        {
            var ver = Assembly.GetEntryAssembly().GetName().Version;
            return ver.Major + "." + ver.Minor + "." + ver.Build + "." + ver.Revision;
        }

        public string GetBuildDate()
        {
           // Parses a fixed literal with the invariant culture, so parsing does not depend on the
           // locale, then formats it with the current culture's long date pattern.
           return DateTime.ParseExact("01.01.2000", "dd.MM.yyyy", CultureInfo.InvariantCulture).ToLongDateString();
        }

        public string GetApplicationName()
        {
            return Assembly.GetEntryAssembly().GetName().Name;
        }

        public string GetBaseDirectory()
        {
            return AppDomain.CurrentDomain.BaseDirectory;
        }

        public void DoEvents()
        {
            // Invoke is synchronous at ApplicationIdle priority, so the empty delegate runs only
            // after queued higher-priority work such as input and rendering, which lets the UI
            // refresh in the middle of an operation.
            Application.Current.Dispatcher.Invoke(DispatcherPriority.ApplicationIdle, new Action(delegate { }));
        }

        public void ShowReportWindow()
        {
            ReportIssueWindow reportIssueWindow = null;
            // Makes at most two attempts: an exception closes the partly created window and
            // retries, while a normal dialog close breaks out of the loop.
            for (int i = 0; i < 2; i++)
            {
                try
                {
                    reportIssueWindow = new ReportIssueWindow();
                    reportIssueWindow.ShowDialog();
                }
                catch
                {
                    reportIssueWindow?.Close();
                    continue;
                }

                break;
            }
        }
    }
}
