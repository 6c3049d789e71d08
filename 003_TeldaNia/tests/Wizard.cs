using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using FTD2XX_NET;

namespace TeldaNia
{
    /// <summary>
    /// The updater as its start runs it, on the simulated cameras named; the pages it opens are
    /// found among the open forms.
    /// </summary>
    sealed class Wizard : IDisposable
    {
        private static int count;
        private readonly DORVILIAUpdaterAppContext context;
        public readonly WizData Data;
        /// <summary>The serial numbers of this run's cameras: fresh ones, a 500 and a 600 series.</summary>
        public readonly string Serial500, Serial600;

        public Wizard(bool attached = true)
        {
            count++;
            Serial500 = String.Format("0050{0:D4}", count);
            Serial600 = String.Format("0060{0:D4}", count);
            Environment.SetEnvironmentVariable("FTD2XX_SIM_CAMERAS", attached ? "583:" + Serial500 + ",683:" + Serial600 : "");
            context = new DORVILIAUpdaterAppContext();
            Data = UI.Get<WizData>(context, "wizData");
        }

        public static SimulatedCamera Camera(string serial) { return FTDI.Camera(serial); }

        public static string Desktop { get { return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory); } }

        /// <summary>Waits for the page of this type to be open.</summary>
        public T Page<T>() where T : Form
        {
            UI.PumpUntil(() => Application.OpenForms.OfType<T>().Any());
            return Application.OpenForms.OfType<T>().Single();
        }

        public static T Get<T>(Form page, string name) { return UI.Get<T>(page, name); }

        public static void Click(Form page, string button)
        {
            Get<Button>(page, button).PerformClick();
            Application.DoEvents();
        }

        /// <summary>Shows the Advanced Configuration page for the camera at this index of the list.</summary>
        public AdvConfigForm Advanced(int camera)
        {
            Form1 start = Page<Form1>();
            Get<ComboBox>(start, "SelectCameraCB").SelectedIndex = camera;
            Click(start, "AdvancedCFGButton");
            AdvConfigForm page = Page<AdvConfigForm>();
            // Xvfb has no window manager to activate the page, so it is activated here.
            UI.Raise(page, "OnActivated", EventArgs.Empty);
            return page;
        }

        /// <summary>A click on the page's own surface with Ctrl and Shift held.</summary>
        public static void CtrlShiftClick(Form page)
        {
            Type x11 = typeof(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11");
            object keyboard = x11.GetField("Keyboard", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
            byte[] keys = (byte[])keyboard.GetType().GetField("key_state_table", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(keyboard);
            keys[0x10] = keys[0x11] = 0x80;
            UI.Raise(page, "OnMouseClick", new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0));
            keys[0x10] = keys[0x11] = 0;
        }

        /// <summary>Chooses the file on the Select File page and runs the load to its end.</summary>
        public LoadProgressForm Load(string file)
        {
            SelectFileForm select = Page<SelectFileForm>();
            Get<TextBox>(select, "FileNameTB").Text = file;
            Click(select, "NextButton");
            return Finish();
        }

        public LoadProgressForm Finish()
        {
            LoadProgressForm progress = Page<LoadProgressForm>();
            UI.PumpUntil(() => Get<Button>(progress, "NextButton").Enabled);
            return progress;
        }

        public static string Status(LoadProgressForm page) { return Get<Label>(page, "StatusLabel").Text; }

        public static string TempFile(string name, byte[] bytes)
        {
            string path = Path.Combine(Path.GetTempPath(), name);
            File.WriteAllBytes(path, bytes);
            return path;
        }

        /// <summary>Leaves no page open and closes the log.</summary>
        public void Dispose()
        {
            Data.WizState = (WizData.WizardState)(-1);
            foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                f.Close();
            TextWriterTraceListener log = UI.Get<TextWriterTraceListener>(context, "myTraceTextListener");
            Trace.Listeners.Remove(log);
            log.Close();
        }
    }
}
