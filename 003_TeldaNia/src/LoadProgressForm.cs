using System;
using System.Threading;
using System.Windows.Forms;

namespace TeldaNia
{
    /// <summary>
    /// Runs the load that wizData.LoadFileType names on a worker thread and shows its progress.
    /// Next is offered once the load has ended.
    /// </summary>
    public partial class LoadProgressForm : Form
    {
        private WizData wizData;

        public LoadProgressForm(ref WizData wizData)
        {
            InitializeComponent();
            this.wizData = wizData;
        }

        private void LoadProgressForm_Load(object sender, EventArgs e)
        {
            // The camera raises LoadProgress without a null check, so the handler goes on first.
            wizData.Cam.LoadProgress += onLoadProgress;
            new Thread(load) { IsBackground = true }.Start();
        }

        private void load()
        {
            bool loaded = false;
            IntelHexFile hexFile = wizData.HexFile;
            switch (wizData.LoadFileType)
            {
                case WizData.LoadType.Hex:
                    loaded = wizData.Cam.LoadFirmware(ref hexFile);
                    break;
                case WizData.LoadType.EepromBin:
                    loaded = wizData.Cam.LoadEEPROM(ref hexFile);
                    break;
                case WizData.LoadType.XSVF:
                    loaded = wizData.Cam.LoadFPGA(wizData.HexFileName);
                    break;
                case WizData.LoadType.Bin:
                    loaded = wizData.Cam.LoadFeatures(wizData.FeatureList);
                    break;
                case WizData.LoadType.Resource:
                    loaded = wizData.Cam.LoadResources();
                    break;
            }
            BeginInvoke(new MethodInvoker(delegate
            {
                wizData.Cam.LoadProgress -= onLoadProgress;
                // Some failures end the load without a Failed event.
                if (!loaded)
                    StatusLabel.Text = new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed).ToString();
                NextButton.Enabled = true;
            }));
        }

        private void onLoadProgress(object source, LoadProgressArgs args)
        {
            BeginInvoke(new MethodInvoker(delegate
            {
                progressBar.Value = Math.Max(0, Math.Min(100, args.Completed));
                StatusLabel.Text = args.ToString();
            }));
        }

        private void NextButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.Reboot;
            Close();
        }
    }
}
