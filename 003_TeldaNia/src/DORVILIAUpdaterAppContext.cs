/*
 * Runs the updater as a chain of wizard forms that share one WizData object: whenever a form
 * closes, OnFormClosed reads WizData.WizState and builds and shows the next form. The constructor
 * also sends Trace output to a log file in the Documents folder and starts with Form1.
 */
using System;
using System.IO;
using System.Windows.Forms;


namespace TeldaNia
{
    class DORVILIAUpdaterAppContext : ApplicationContext
    {
        private Form1 form1;
        private AdvConfigForm advConfigForm;
        private LoadProgressForm loadProgressForm;
        private RebootForm rebootForm;
        private SelectFileForm selectFileForm;
        private WizData wizData;
        private Stream myFile;
        private System.Diagnostics.TextWriterTraceListener myTraceTextListener;

        public DORVILIAUpdaterAppContext()
        {
            Application.ApplicationExit += OnApplicationExit;
            wizData = new WizData();
            // HexFileName starts as the Documents folder itself; File.Create overwrites any
            // earlier log, so each run keeps only its own trace.
            String docPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            wizData.HexFileName = docPath;

            string filename = Path.Combine(docPath, "DORVILIA Camera Updater Log.txt");
            myFile = File.Create(filename);
            myTraceTextListener = new System.Diagnostics.TextWriterTraceListener(myFile);

            System.Diagnostics.Trace.Listeners.Add(myTraceTextListener);
            System.Diagnostics.Trace.WriteLine("Trace Start **********");
            System.Diagnostics.Trace.Flush();

            form1 = new Form1(ref wizData);
            initForm(form1);
            form1.Show();
        }

        private void OnApplicationExit(Object sender, EventArgs e)
        {
            // Flushes buffered trace lines so the log file holds the end of the run.
            System.Diagnostics.Trace.Flush();
        }

        private void OnFormClosed(Object sender, EventArgs e)
        {
            // Exit quits the application; a state with no case here leaves no new form showing
            // while the application keeps running.
            switch (wizData.WizState)
            {
                case WizData.WizardState.Start:
                    form1 = new Form1(ref wizData);
                    initForm(form1);
                    form1.Show();
                    break;
                case WizData.WizardState.AdvConfig:
                    advConfigForm = new AdvConfigForm(ref wizData);

                    initForm(advConfigForm);
                    advConfigForm.Show();
                    break;
                case WizData.WizardState.SpecifyFilename:
                    selectFileForm = new SelectFileForm(ref wizData);
                    initForm(selectFileForm);
                    selectFileForm.Show();
                    break;
                case WizData.WizardState.LoadProgress:
                    loadProgressForm = new LoadProgressForm(ref wizData);
                    initForm(loadProgressForm);
                    loadProgressForm.Show();
                    break;
                case WizData.WizardState.Reboot:
                    rebootForm = new RebootForm(ref wizData);
                    initForm(rebootForm);
                    rebootForm.Show();
                    break;
                case WizData.WizardState.Exit:
                    Application.Exit();
                    break;
            }
        }

        /// <summary>
        /// Every form gets the Closed hook that drives the chain, and shows a fixed dialog with no
        /// title-bar buttons.
        /// </summary>
        private void initForm(Form form)
        {
            form.Closed += OnFormClosed;
            form.StartPosition = FormStartPosition.CenterScreen;
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.MaximizeBox = false;
            form.MinimizeBox = false;
            form.ControlBox = false;
        }
    }
}
