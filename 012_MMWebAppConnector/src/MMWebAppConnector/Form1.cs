/*
 * Runs a tray-resident window whose pool thread loops forever, each pass blocking on the private
 * request queue for one sales-transfer message, signing in with the message's credentials,
 * performing the item, work order or manufacturing order transfer, and sending a status reply on
 * the response queue. Every step is reported through appendLineToLog, which marshals to the UI
 * thread, keeps the text box short, drops near-duplicate lines and forwards each line to
 * writeToLogFile. writeToLogFile appends to one file per day and prunes old files on every write.
 * Menu handlers manage hiding to the tray, confirmed exit, the launch-at-login registry value and
 * opening the log folder.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Messaging;
using System.Net;
using System.Reflection;
using System.ServiceProcess;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using IxviLor.ClientGlobals;
using IxviLor.Globals;
using DordeDex;
using AlneDex;

namespace MMWebAppConnector
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Reply text sent back on any transfer that did not return an error result.
        /// </summary>
        protected static string TRANSACTION_SUCCESSFUL = "Transaction Successful";
        /// <summary>
        /// Polled by ThreadProc before each pass, so setting it false stops the loop only after the
        /// current blocking receive returns.
        /// </summary>
        public static bool bContinue = true;
        
        /// <summary>
        /// Set in the constructor and cleared the first time the window is minimized on show, so
        /// the start-minimized request applies only once.
        /// </summary>
        private bool startFlag;
        private bool startMinimized;

        /// <summary>
        /// Upper bound on lines shown in textBox1; older lines are trimmed before each append.
        /// </summary>
        private const int _maxLogLines = 100;
        /// <summary>
        /// Log files whose last write is older than this many days are deleted each time a line is
        /// written.
        /// </summary>
        private const int _maxDaysOfLogFilesToKeep = 30;

        /// <summary>
        /// Lives under the shared Common Documents folder, so every Windows user of the machine
        /// writes to the same log files; where the platform has no such folder (Mono), under the
        /// shared application data folder.
        /// </summary>
        private string _logFolderPath = Path.Combine(new[] { Environment.SpecialFolder.CommonDocuments, Environment.SpecialFolder.CommonApplicationData }
            .Select(f => Environment.GetFolderPath(f)).First(f => f != ""), @"IxviLor\IxviLorWebApp\MMEXTAppConnector\Logs");

        /// <summary>
        /// isMinimized is kept until Form1_Shown, because minimizing before the form is shown would
        /// not run the tray-hiding path.
        /// </summary>
        public Form1(bool isMinimized = false)
        {
            InitializeComponent();
            startFlag = true;
            startMinimized = isMinimized;
        }

        private void Form1_Shown(object sender, EventArgs e)
        {
            // Written straight to the file, bypassing the on-screen log, since no message has been
            // queued yet.
            writeToLogFile("Application started");
            // The worker runs on a pool thread because ProcessMessage blocks in Receive until a
            // request arrives; running it on the UI thread would freeze the window.
            ThreadPool.QueueUserWorkItem(ThreadProc);
            if (startMinimized && startFlag)
            {
                startFlag = false;
                // Setting Minimized raises Resize, and Form1_Resize then hides the window and
                // shows the tray icon.
                WindowState = FormWindowState.Minimized;
            }
        }

        /// <summary>
        /// Returns true when the folder exists or was created; on failure it logs to the screen
        /// only (writeToFile false) so the failure cannot recurse back into writeToLogFile.
        /// </summary>
        private bool createLogFolder()
        {
            try
            {
                Directory.CreateDirectory(_logFolderPath);
                return true;
            }
            catch (Exception e)
            {
                appendLineToLog("ERROR while creating log directory: " + e.Message, writeToFile: false);
                return false;
            }
        }

        private void appendLineToLog(string value, bool writeToFile = true)
        {
            // Called from the worker thread, so the call is re-posted to the UI thread before
            // touching textBox1.
            if (InvokeRequired)
            {
                try
                {
                    // Invoke blocks the worker until the UI thread has appended the line; an
                    // ObjectDisposedException while the form is closing is swallowed so the worker
                    // is not torn down.
                    Invoke(new Action<string, bool>(appendLineToLog), value, writeToFile);
                }
                catch (ObjectDisposedException)
                {
                } // ignore it
                return;
            }

            // See if we need to remove the oldest line(s) in displayed log text
            string[] lines = textBox1.Lines;
            // With 100 or more entries only the last 100 are kept, and the new line is then
            // appended after them.
            if (lines.Length >= _maxLogLines)
            {
                IEnumerable<string> newLines = lines.Skip(lines.Length - _maxLogLines); // Keep the last _maxLogLines lines
                textBox1.Lines = newLines.ToArray();
            }
            
            // See if we need to avoid duplicate messages appearing in log - especially relevant in certain scenarios (e.g. having an exception injected in the MQ response vs actual message)
            // The 2nd condition checks if the prior line ends with the same message, meaning that we just might avoid printing the same message since it's reasonably close to the last message
            if (lines.Length < 2 || !lines[lines.Length - 2].EndsWith(value))
            {
                // The text box line is prefixed with DateTime.Now, which is what lets
                // writeToLogFile recognise it as already stamped.
                string newLine = String.Format("{0}: {1}\r\n", DateTime.Now, value);
                textBox1.AppendText(newLine);
                // Only a line that passed the duplicate check reaches the file, so file and screen
                // stay in step.
                if (writeToFile)
                    writeToLogFile(newLine);
            }
        }

        // Append the last log message to a log file for the current day - write a log line that's properly timestamped
        private void writeToLogFile(string value)
        {
            // If the folder cannot be created, nothing is written and no pruning happens for this
            // call.
            if (createLogFolder())
            {
                try
                {
                    // The timestamp, when present, is always at the start of the string.
                    const int dateLineIndex = 0;
                    // Check if we need to append a timestamp to the value
                    if (!value.Contains(": ") || !isDate(value.Substring(dateLineIndex, value.IndexOf(": "))))
                        value = String.Format("{0}: {1}\r\n", DateTime.Now, value);
                    // One file per day, named by year, month and day, so lines roll over to a new
                    // file at midnight local time.
                    File.AppendAllText(_logFolderPath + "\\" + DateTime.Now.ToString("yyyyMMdd") + ".log", value);
                }
                catch (Exception e)
                {
                    // A write failure is shown on screen only and not retried.
                    textBox1.AppendText("ERROR while writing text to log file: " + e.Message);
                }

                // Delete/clean-up - this is extra, to make sure we keep only the log files at or over a certain date
                try
                {
                    // Pruning runs on every write and compares last write time, not file name,
                    // against now minus 30 days; any failure is ignored so logging carries on.
                    new DirectoryInfo(_logFolderPath).GetFiles() // Contais all files in the directory
                        // Select files with containing .log and having last write time at/over the current date - _maxDaysOfLogFilesToKeep
                        .Where(f => f.Extension == ".log" && f.LastWriteTime < DateTime.Now.AddDays(-_maxDaysOfLogFilesToKeep))
                        .ToList().ForEach(f => DeleteFile(f)); // then convert to list (< 1.000 should be OK in list format?) and delete each file
                }
                catch (Exception)
                { }
            }

            void DeleteFile(FileInfo fileObj)
            {
                fileObj.Delete();
            }
        }

        /// <summary>
        /// Uses the current culture's parsing rules, the same culture that formatted DateTime.Now
        /// in the line.
        /// </summary>
        private bool isDate(string value)
        {
            return DateTime.TryParse(value, out DateTime dateValue);
        }

        /// <summary>
        /// Handles at most one request per call and returns early, after a one-second pause, when
        /// the queue service or request queue is unavailable; ThreadProc simply calls it again.
        /// </summary>
        private void ProcessMessage(string directory)
        {
            // Stays "Failure" with BadRequest unless the API reports errors or the transfer
            // succeeds.
            string jobResult = "Failure";
            HttpStatusCode httpStatus = HttpStatusCode.BadRequest;
            // Null when no installed service is named MSMQ, which leads to the not-installed
            // branch below; a platform without a service manager (Mono) has no such service.
            ServiceController[] services;
            try { services = ServiceController.GetServices(); } catch (NotImplementedException) { services = new ServiceController[0]; }
            using (ServiceController serviceController = services.ToList().Find(o => o.ServiceName == "MSMQ"))
            {
                if (serviceController != null)
                {
                    if (serviceController.Status != ServiceControllerStatus.Running)
                    {
                        appendLineToLog("The Message Queuing service is not running.");
                        // The pause keeps the calling loop from spinning while the service is
                        // stopped.
                        Thread.Sleep(1000);
                        return;
                    }

                    if (MessageQueue.Exists(@".\Private$\IxviLorRequest"))
                    {
                        using (MessageQueue logMq = new MessageQueue(@".\Private$\IxviLorRequest"))
                        {
                            try
                            {
                                // The formatter must list the exact body type, or reading Body
                                // cannot deserialize the message.
                                logMq.Formatter = new XmlMessageFormatter(new Type[]{typeof(AlneDex.Models.SalesTransferTransactionDefinitionMSMQ)});
                                appendLineToLog("Waiting for a message...");
                                // Receive has no timeout, so the worker blocks here until a
                                // request arrives; any failure from here on is caught by the outer
                                // handler and the queue is closed.
                                AlneDex.Models.SalesTransferTransactionDefinitionMSMQ iMsg = (AlneDex.Models.SalesTransferTransactionDefinitionMSMQ) logMq.Receive().Body;
                                appendLineToLog("Message received");
                                // The session uses the company, user and decrypted password
                                // carried in the message, together with the executable's folder
                                // passed in as directory.
                                APISession api = new APISession(Helper.GetMMUrl(), iMsg.CompanyName, iMsg.UserID,
                                    EncDec.PWDecrypt(iMsg.EncryptedPassword),
                                    AlneDex.Helper.GetCompatabilityVersion(), "", directory);
                                if (api.Logon())
                                {
                                    appendLineToLog("Logged In");
                                    try
                                    {

                                        // Execute the requested action
                                        var res = new List<AlneDex.Models.SerializableExpandoObject>();
                                        APISession.APIResult result = APISession.APIResult.ERROR;
                                        string transactionJob;
                                        // The first non-null identifier decides the transfer kind,
                                        // checked in the order item, work order, manufacturing
                                        // order.
                                        if (iMsg.ItemID != null)
                                        {
                                            transactionJob = "Item";
                                            result = api.TransferItemToSales(iMsg.ItemID, iMsg.SalesItem, iMsg.Quantity, iMsg.TransactionDate, iMsg.LocationID, iMsg.SalesLocation, iMsg.BinNo,
                                                iMsg.Reverse, iMsg.Comment, iMsg.ABuild, iMsg.JobID, iMsg.SLTList);
                                        }
                                        else if (iMsg.WoID != null)
                                        {
                                            transactionJob = "Work Order";
                                            result = api.TransferWorkOrderToSales(iMsg.WoID, iMsg.WoLine, iMsg.Quantity, iMsg.TransactionDate, iMsg.Reverse, iMsg.Comment, iMsg.BinNo, iMsg.SLTList);
                                        }
                                        else if (iMsg.MoID != null)
                                        {
                                            transactionJob = "Manufacturing Order";
                                            result = api.TransferMOToSales(iMsg.MoID, iMsg.Quantity, iMsg.TransactionDate, iMsg.Reverse, iMsg.Comment, 
                                                iMsg.Bin, iMsg.SLTList, iMsg.SalesLocation, iMsg.SalesItem);
                                        }
                                        else
                                        {
                                            // With no identifier, result stays Error, so the reply
                                            // is BadRequest with "Failure" unless the session
                                            // already holds errors.
                                            transactionJob = "Invalid";
                                        }
                                        
                                        string strBinSLTResponse = "";
                                        if (result == APISession.APIResult.ERROR)
                                        {
                                            if (api.Errors.Count > 0)
                                            {
                                                foreach (var error in api.Errors)
                                                {
                                                    appendLineToLog(error.message);
                                                }
                                                // Every error is logged, but only one message goes
                                                // back to the caller: the first after ordering the
                                                // errors by their informational value.
                                                jobResult = api.Errors.OrderBy(err => err.informational).First().message;
                                            }
                                        }
                                        else
                                        {
                                            jobResult = TRANSACTION_SUCCESSFUL;
                                            httpStatus = HttpStatusCode.OK;
                                            // Use our existing BuildBinSLT code even if we don't really have prompts... This will tell the caller if the Item/Job/LOT/Locations are valid.
                                            BuildBinSLTResponse(ref res, api);
                                            strBinSLTResponse = "PromptForBins=" + ((dynamic)res[0]).PromptForBins + "; PromptForSLT=" + ((dynamic)res[0]).PromptForSLT +
                                                                "; TransactionDate=" + ((dynamic)res[0]).TransactionDate + "; UserId=" + ((dynamic)res[0]).UserId;
                                        }
                                        // On an error result strBinSLTResponse stays empty, so the
                                        // logged line ends after the job result.
                                        appendLineToLog(String.Format("{0} sales transfer: {1}, {2}, {3}", transactionJob, httpStatus, jobResult,
                                            strBinSLTResponse));
                                        api.Logoff(true);
                                        try
                                        {
                                            // send response (our stuff is quick; this won't last the message timeout for the response)
                                            if (MessageQueue.Exists(@".\Private$\IxviLorResponse"))
                                            {
                                                using (MessageQueue oMq = new MessageQueue(@".\Private$\IxviLorResponse"))
                                                {
                                                    oMq.Formatter = new XmlMessageFormatter(new Type[] { typeof(AlneDex.Models.MMResponse) });
                                                    // TimeToBeReceived of 90 seconds makes an unread
                                                    // reply expire from the response queue instead of
                                                    // piling up.
                                                    TimeSpan timeout = new TimeSpan(0, 0, 90);
                                                    System.Messaging.Message oMsg = new System.Messaging.Message();
                                                    oMsg.Label = "Sales Transfer Response";
                                                    // res holds the one bins/SLT object on success and
                                                    // is empty on failure.
                                                    oMsg.Body = new AlneDex.Models.MMResponse(httpStatus, jobResult, res);
                                                    oMsg.TimeToBeReceived = timeout;
                                                    // If the response queue does not exist the reply is
                                                    // skipped with no log line, and send errors are
                                                    // ignored.
                                                    oMq.Send(oMsg);
                                                }
                                            }
                                        }
                                        catch (Exception)
                                        {
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A transfer or reply-building step that throws is logged and answered
                                        // with the status and result reached so far, so the caller is not
                                        // left waiting.
                                        appendLineToLog(ex.Message);
                                        if (MessageQueue.Exists(@".\Private$\IxviLorResponse"))
                                        {
                                            using (MessageQueue oMq = new MessageQueue(@".\Private$\IxviLorResponse"))
                                            {
                                                oMq.Send(new System.Messaging.Message(new AlneDex.Models.MMResponse(httpStatus, jobResult, new List<AlneDex.Models.SerializableExpandoObject>()))
                                                    { Label = "Sales Transfer Response", TimeToBeReceived = new TimeSpan(0, 0, 90) });
                                            }
                                        }
                                    }
                                    finally
                                    {
                                        // Reached on every exit from the transfer block, including
                                        // exceptions, so the session is logged off when it is
                                        // still logged in.
                                        if (api.IsLoggedIn())
                                        {
                                            api.Logoff(true);
                                        }
                                    }
                                }
                                else
                                {
                                    appendLineToLog("Login failed");
                                    if (MessageQueue.Exists(@".\Private$\IxviLorResponse"))
                                    {
                                        using (MessageQueue oMq = new MessageQueue(@".\Private$\IxviLorResponse"))
                                        {
                                            oMq.Send(new System.Messaging.Message(new AlneDex.Models.MMResponse(httpStatus, jobResult, new List<AlneDex.Models.SerializableExpandoObject>()))
                                                { Label = "Sales Transfer Response", TimeToBeReceived = new TimeSpan(0, 0, 90) });
                                        }
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // A request that cannot be read, whose password cannot be decrypted or
                                // whose logon throws is logged and answered in the same form; a failed
                                // send is ignored, as on the success path.
                                appendLineToLog(ex.Message);
                                try
                                {
                                    if (MessageQueue.Exists(@".\Private$\IxviLorResponse"))
                                    {
                                        using (MessageQueue oMq = new MessageQueue(@".\Private$\IxviLorResponse"))
                                        {
                                            oMq.Send(new System.Messaging.Message(new AlneDex.Models.MMResponse(httpStatus, jobResult, new List<AlneDex.Models.SerializableExpandoObject>()))
                                                { Label = "Sales Transfer Response", TimeToBeReceived = new TimeSpan(0, 0, 90) });
                                        }
                                    }
                                }
                                catch (Exception)
                                {
                                }
                            }
                            finally
                            {
                                // Closes the request queue on every path, including a failed
                                // Receive.
                                logMq.Close();
                            }
                        }
                    }
                    else
                    {
                        // Only logs and waits one second; the existence check is repeated on the
                        // next pass.
                        appendLineToLog("Message queue will be created when performing the initial Sales Transfer...");
                        Thread.Sleep(1000);
                    }
                }
                else
                {
                    appendLineToLog("Message Queuing has not been installed on this computer.");
                    Thread.Sleep(1000);
                }
            }
        }

        /// <summary>
        /// Builds the single response object from the session's bins and SLT flags and its last
        /// transaction log entry; TransactionLogRange is a nested object with Start and End taken
        /// from entry1 and entry2.
        /// </summary>
        protected static void BuildBinSLTResponse(ref List<AlneDex.Models.SerializableExpandoObject> res, APISession api)
        {
            dynamic oResponse = new AlneDex.Models.SerializableExpandoObject();
            oResponse.PromptForBins = api.NeedsBins;
            oResponse.PromptForSLT = api.needsSLT;
            oResponse.TransactionLogRange = new AlneDex.Models.SerializableExpandoObject();
            oResponse.TransactionLogRange.Start = api.LastTransLogInfo.entry1;
            oResponse.TransactionLogRange.End = api.LastTransLogInfo.entry2;
            oResponse.TransactionDate = api.LastTransLogInfo.transactionDate;
            oResponse.UserId = api.LastTransLogInfo.userId;
            res.Add(oResponse);
        }

        /// <summary>
        /// Runs on a pool thread for the life of the process; dir is computed once and handed to
        /// every APISession.
        /// </summary>
        void ThreadProc(Object stateInfo)
        {
            string dir = Path.GetDirectoryName(Application.ExecutablePath);
            // There is no delay when a message is processed, so the loop relies on Receive
            // blocking, or on the one-second sleeps in ProcessMessage, to avoid spinning.
            while (Form1.bContinue)
            {
                ProcessMessage(dir);
                Application.DoEvents();
            }
        }

        private void ExitTool_Click(object sender, EventArgs e)
        {
            exitApplication();
        }

        private void TrayIcon_DoubleClick(object sender, EventArgs e)
        {
            displayMainWindow(true);
        }

        // Handles visibility of main window
        private void displayMainWindow(bool showWindow)
        {
            // Visibility, taskbar entry and window state change together, and the tray icon is
            // shown only while the window is hidden, so the user always has one way back in.
            Visible = showWindow;
            ShowInTaskbar = showWindow;
            WindowState = (showWindow) ? FormWindowState.Normal : FormWindowState.Minimized;
            TrayIcon.Visible = !showWindow;
        }

        private void showToolStripMenuItem_Click(object sender, EventArgs e)
        {
            displayMainWindow(true);
        }

        private void Form1_Resize(object sender, EventArgs e)
        {
            // Every minimize, by the user or from Form1_Shown, sends the window to the tray.
            if (WindowState == FormWindowState.Minimized)
            {
                displayMainWindow(false);
            }
        }

        private void Form1_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a close started by the user asks for confirmation; Application.Exit raises this
            // event with another reason, so exitApplication does not prompt twice, and a Windows
            // shutdown closes without asking.
            if (e.CloseReason == CloseReason.UserClosing && !exitApplication())
                e.Cancel = true;
        }

        private bool confirmToExitApp()
        {
            // Returns true only when the user picks Yes; closing the dialog any other way counts
            // as No.
            return MessageBox.Show("Shutting down " + Text + " will stop communication between IxviLor Manufacturing EXT and desktop accounting apps. " + Environment.NewLine + Environment.NewLine + "Do you want to shut it down anyway?",
                       Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        private void exitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            exitApplication();
        }

        // Handles the user's choice to exit application
        private bool exitApplication()
        {
            // Returns whether the application is exiting, so Form1_FormClosing can cancel the
            // close on No.
            if (confirmToExitApp())
            {
                // Logged before Application.Exit so the line reaches the file while the form still
                // exists.
                writeToLogFile("Application stopped by user");
                Application.Exit();
                return true;
            }

            return false;
        }

        private void OpenRestConfigEditorTool_Click(object sender, EventArgs e)
        {
            try
            {
                // CodeBase is a file URI; LocalPath turns it into a path, and Parent steps from
                // the executable's folder up one level to look for the helper program.
                string restConfigHelperdLocation = Path.Combine(Directory.GetParent(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath).Parent.FullName, "MMRestConfigHelper.exe"); // Step away from the bin folder, then go into it
                MIUtils.OpenFile(restConfigHelperdLocation);
            }
            catch (Exception ex)
            {
                // Any failure, such as a missing helper program, is reported and the connector
                // keeps running.
                MessageBox.Show("There was a problem opening IxviLor Manufacturing EXT Configuration: " + ex.Message, "Error starting application", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        
        // Check launch at login status when opening Tools menu
        private void toolMenuItem_DropDownOpening(object sender, EventArgs e)
        {
            // Changing Checked here raises CheckedChanged, so the registry handler runs whenever
            // the stored state differs from the tick the menu had.
            launchAtLoginToolStripMenuItem.Checked = CheckIfLaunchOnStartupIsEnabled();
        }

        // Return true if application is set to launch at login (based on registry key value)
        private bool CheckIfLaunchOnStartupIsEnabled()
        {
            bool enabled = false;
            try
            {
                // Reads the per-user Run value named MMWebAppConnector; the empty-string default
                // is returned when the value is missing, and null when the key is missing.
                object value = Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "MMWebAppConnector", "");   // This key is for the current user
                if (value != null)
                {
                    var keyvalue = (string)value;
                    if (!String.IsNullOrWhiteSpace(keyvalue))
                    {
                        // Ignore optional ("-autoStart") parameter - located at the end of the key's value
                        int optionalParamLocation = keyvalue.LastIndexOf("-autoStart");
                        // The stored value is the quoted executable path followed by " -autoStart",
                        // so cutting at that suffix, the space and the quotes leaves the path to check.
                        keyvalue = keyvalue.Substring(0, optionalParamLocation).Trim().Trim('"');
                        // Reported as enabled only if the registered executable still exists, so a
                        // moved or removed install shows as off; any error also leaves it false.
                        enabled = File.Exists(keyvalue);    // Check if the application still exists in the same location as the registry key
                    }
                }
            }
            catch (Exception)
            { }

            return enabled;
        }

        // Handles user's choice to launch at login
        private void launchAtLoginToolStripMenuItem_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Registers the path of the running assembly, so the Run value follows wherever
                // this copy was started from.
                string thisApp = new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath;
                ToolStripMenuItem checkbox = sender as ToolStripMenuItem;
                if (checkbox != null)
                {
                    if (checkbox.Checked)   // Choose to launch at login
                    {
                        // Quoted, so a path with spaces names one program; -autoStart is appended
                        // so a launch at login can be told apart from a manual start.
                        thisApp = "\"" + thisApp + "\" -autoStart"; // Add optional param to tell the app that it's an automated startup at login
                        Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "MMWebAppConnector", thisApp); // This key is for the current user
                    }
                    else    // Choose not to launch at login
                    {
                        string keyPath = @"Software\Microsoft\Windows\CurrentVersion\Run";
                        using (var registryKey = Registry.CurrentUser.OpenSubKey(keyPath, true)) // This key is for the current user
                        {
                            // Deletes the value only when the Run key exists; deleting a value
                            // that is not there throws and lands in the catch below.
                            registryKey?.DeleteValue("MMWebAppConnector");
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Every failure in this handler, whatever its cause, shows this same message.
                MessageBox.Show("Unable to set the key. Please retry while running with Admin privileges.", Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void openLogFolderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Creating the folder first makes sure Explorer opens it even before any log line
                // was written; a failure is thrown so it shows the same message as a failed
                // launch.
                if (!createLogFolder()) 
                    throw new ArgumentException();

                // Opens the folder by starting explorer with the folder path as its argument.
                MIUtils.OpenFile(new ProcessStartInfo
                {
                    FileName = "explorer",
                    Arguments = _logFolderPath
                }, false, true);
            }
            catch (Exception)
            {
                MessageBox.Show("The log folder could not be created: [" + _logFolderPath + "]", Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
