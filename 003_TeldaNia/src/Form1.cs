using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace TeldaNia
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// The button handlers record the user's choice in WizState (and LoadFileType) and then
        /// close the form.
        /// </summary>
        WizData wizData;
        /// <summary>
        /// Starts true, so updateUI leaves the fields blank until listCameras finds a camera.
        /// </summary>
        bool noCameras = true;

        public Form1(ref WizData wizData)
        {
            InitializeComponent();
            this.wizData = wizData;
            System.Version version = System.Reflection.Assembly.GetEntryAssembly().GetName().Version;
            VersionLabel.Text = version.ToString();
        }

        private void UpdateFWButton_Click(object sender, EventArgs e)
        {
            wizData.LoadFileType = WizData.LoadType.Hex;
            wizData.WizState = WizData.WizardState.SpecifyFilename;
            this.Close();
        }

        private void AdvancedCFGButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.AdvConfig;
            this.Close();
        }

        private void ExitButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.Exit;
            this.Close();
        }

        private void RefreshButton_Click(object sender, EventArgs e)
        {
            listCameras();
            updateUI();
        }

        void listCameras()
        {
            DORVILIACamera[] cameras;
            // initialize camera selection combo box

            SelectCameraCB.DisplayMember = "USBSerial";

            cameras = DORVILIACamera.ListCameras();


            SelectCameraCB.Items.Clear();

            if ((cameras != null) && (cameras.Length > 0))
            {
                SelectCameraCB.Items.AddRange(cameras);
                // This raises SelectedIndexChanged before noCameras changes below, so updateUI
                // runs with the old flag. The updateUI call after listCameras, in Form1_Load and
                // in Refresh, is what fills the fields.
                SelectCameraCB.SelectedIndex = 0;
                noCameras = false;
            }
            else
            {
                // A plain string fills the list here. noCameras must be true whenever it is
                // selected, since updateUI casts the selected item to DORVILIACamera.
                SelectCameraCB.Items.Add("No Cameras");
                SelectCameraCB.SelectedIndex=0;
                noCameras = true;
            }
        }

        private void SelectCameraCB_SelectedIndexChanged(object sender, EventArgs e)
        {
            updateUI();
        }

        private void Form1_MouseClick(object sender, MouseEventArgs e)
        {

        }

        private void Form1_Activated(object sender, EventArgs e)
        {

        }


        private void updateUI()
        {
            if (!noCameras)
            {
                try
                {
                    // The camera is opened only for these reads and closed again, both here and in
                    // the catch.
                    wizData.Cam = (DORVILIACamera)SelectCameraCB.SelectedItem;
                    wizData.Cam.Open();
                    SerialTB.Text = wizData.Cam.HWSerial;
                    ModelTB.Text = wizData.Cam.DisplayedModel;
                    MFGDateTB.Text = wizData.Cam.ManufactureDate;
                    FWVersionTB.Text = wizData.Cam.FWVersion;
                    FPGAVersionTB.Text = wizData.Cam.FPGAVersion;
                    HWVersionTB.Text = wizData.Cam.HWVersion;
                    wizData.Cam.Close();
                    // The buttons are enabled only once every read has succeeded. On an exception
                    // they are disabled, and some boxes may hold partial data.
                    UpdateFWButton.Enabled = true;
                    AdvancedCFGButton.Enabled = true;
                }
                catch (Exception)
                {
                    wizData.Cam.Close();
                    UpdateFWButton.Enabled = false;
                    AdvancedCFGButton.Enabled = false;

                }
            }
            else
            {
                SerialTB.Text = "";
                ModelTB.Text = "";
                MFGDateTB.Text = "";
                FWVersionTB.Text = "";
                FPGAVersionTB.Text = "";
                HWVersionTB.Text = "";
                UpdateFWButton.Enabled = false;
                AdvancedCFGButton.Enabled = false;
            }
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            listCameras();
            updateUI();

        }
    }
}
