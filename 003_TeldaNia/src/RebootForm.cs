using System;
using System.Windows.Forms;

namespace TeldaNia
{
    /// <summary>
    /// Restarts the camera out of its bootloader, then returns the wizard to Select Camera.
    /// </summary>
    public partial class RebootForm : Form
    {
        private WizData wizData;

        public RebootForm(ref WizData wizData)
        {
            InitializeComponent();
            this.wizData = wizData;
        }

        private void RebootButton_Click(object sender, EventArgs e)
        {
            UseWaitCursor = true;
            wizData.Cam.Reset();
            UseWaitCursor = false;
            wizData.WizState = WizData.WizardState.Start;
            Close();
        }
    }
}
