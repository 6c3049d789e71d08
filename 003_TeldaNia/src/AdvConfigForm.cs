/*
 * Shows the camera's feature flags and lets the user pick the next wizard step. Every change or
 * choice goes through the WizData held in the field: each checkbox handler opens the camera,
 * writes all four flags back with UpdateEEPROMSettings, closes it, and re-reads. Each button
 * records the next WizState, and sometimes a LoadFileType, before closing the form. A Shift+Ctrl
 * click on the form shows and enables the hidden controls.
 */
using System;
using System.Windows.Forms;

namespace TeldaNia
{
    public partial class AdvConfigForm : Form
    {
        /// <summary>
        /// Set once by the constructor. Every handler reaches the camera through it and records its
        /// choice of next step in it.
        /// </summary>
        private WizData wizData;

        public AdvConfigForm(ref WizData wizData)
        {
            this.InitializeComponent();

            this.wizData = wizData;
        }

        /// <summary>
        /// Activated fires each time the form gains focus, so the controls are re-read from the
        /// camera every time the user returns to it.
        /// </summary>
        private void AdvConfigForm_Activated(object sender, EventArgs e)
        {
            this.UpdateUI();
        }

        /// <summary>
        /// Opens the camera, copies its four flags into the checkboxes, enables the FPGA button
        /// only when HasFPGA is true, and closes it. Assigning Checked raises CheckedChanged only
        /// when the value differs, so a refresh can run that box's handler.
        /// </summary>
        private void UpdateUI()
        {
            try
            {
                // Re-enabled on each pass so an earlier failure does not leave them greyed out.
                // AutoZero is not touched here; only the Shift+Ctrl click enables it.
                FilterWheelCheckBox.Enabled = true;
                ShutterCheckBox.Enabled = true;
                OverscanCheckBox.Enabled = true;

                wizData.Cam.Open();
                FilterWheelCheckBox.Checked = wizData.Cam.bFilterEnabled;
                ShutterCheckBox.Checked = wizData.Cam.bShutterEnabled;
                OverscanCheckBox.Checked = wizData.Cam.bOverScanEnabled;
                AutoZeroCheckBox.Checked = wizData.Cam.bAutoZeroEnabled;

                FPGAButton.Enabled = wizData.Cam.HasFPGA;
                wizData.Cam.Close();
            }
            catch (Exception)
            {
                // Any error while reading disables the feature controls and the FPGA button, and
                // still closes the camera.
                FilterWheelCheckBox.Enabled = false;
                ShutterCheckBox.Enabled = false;
                OverscanCheckBox.Enabled = false;
                AutoZeroCheckBox.Enabled = false;
                FPGAButton.Enabled = false;
                wizData.Cam.Close();
            }
        }

        private void BackButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.Start;

            this.Close();
        }

        private void NextButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.Reboot;
            this.Close();
        }

        /// <summary>
        /// Closes the camera before leaving, then asks for a filename for an XSVF load.
        /// </summary>
        private void FPGAButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.SpecifyFilename;
            wizData.Cam.Close();
            wizData.LoadFileType = WizData.LoadType.XSVF;
            this.Close();
        }

        private void FeatureButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.SpecifyFilename;
            wizData.LoadFileType = WizData.LoadType.Bin;
            this.Close();
        }

        private void FeatureButton_MouseDown(object sender, MouseEventArgs e)
        {

        }

        private void AdvConfigForm_MouseClick(object sender, MouseEventArgs e)
        {
            // Both bits must be set: with Shift alone the masked value is Shift, which does not
            // equal Shift|Control. Other keys such as Alt are masked out and do not matter.
            // Nothing hides these controls again.
            if ((Control.ModifierKeys & (Keys.Shift | Keys.Control)) == (Keys.Shift | Keys.Control))
            {
                FeatureButton.Enabled = true;
                FeatureButton.Visible = true;
                AutoZeroCheckBox.Enabled = true;
                AutoZeroCheckBox.Visible = true;
                LoadEepromFile.Enabled = true;
                LoadEepromFile.Visible = true;
                saveEEPROMButton.Enabled = true;
                saveEEPROMButton.Visible = true;
                loadResButton.Enabled = true;
                loadResButton.Visible = true;
            }
        }

        /// <summary>
        /// Writes all four flags at once. The changed one comes from this checkbox and the other
        /// three from the camera's current values, then UpdateUI re-reads them. On failure only the
        /// camera is closed, so the box keeps the user's value. The wait cursor is shown for the
        /// whole exchange.
        /// </summary>
        private void FilterWheelCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            UseWaitCursor = true;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                wizData.Cam.Open();
                wizData.Cam.UpdateEEPROMSettings(wizData.Cam.bShutterEnabled,
                    FilterWheelCheckBox.Checked, wizData.Cam.bOverScanEnabled,
                    wizData.Cam.bAutoZeroEnabled);
                wizData.Cam.Close();
                UpdateUI();
            }
            catch (Exception)
            {
                wizData.Cam.Close();
            }
            Cursor.Current = Cursors.Default;
            UseWaitCursor = false;
        }

        /// <summary>
        /// Same pattern as the filter wheel handler, with the shutter flag taken from its checkbox.
        /// </summary>
        private void ShutterCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            UseWaitCursor = true;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                wizData.Cam.Open();
                wizData.Cam.UpdateEEPROMSettings(ShutterCheckBox.Checked,
                    wizData.Cam.bFilterEnabled, wizData.Cam.bOverScanEnabled,
                    wizData.Cam.bAutoZeroEnabled);
                wizData.Cam.Close();
                UpdateUI();
            }
            catch (Exception)
            {
                wizData.Cam.Close();
            }
            Cursor.Current = Cursors.Default;
            UseWaitCursor = false;
        }

        /// <summary>
        /// Same pattern, with the overscan flag taken from its checkbox.
        /// </summary>
        private void OverscanCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            UseWaitCursor = true;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                wizData.Cam.Open();
                wizData.Cam.UpdateEEPROMSettings(wizData.Cam.bShutterEnabled,
                    wizData.Cam.bFilterEnabled, OverscanCheckBox.Checked,
                    wizData.Cam.bAutoZeroEnabled);
                wizData.Cam.Close();
                UpdateUI();
            }
            catch (Exception)
            {
                wizData.Cam.Close();
            }
            Cursor.Current = Cursors.Default;
            UseWaitCursor = false;
        }

        /// <summary>
        /// Same pattern, with the auto-zero flag taken from its checkbox.
        /// </summary>
        private void AutoZeroCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            UseWaitCursor = true;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                wizData.Cam.Open();
                wizData.Cam.UpdateEEPROMSettings(wizData.Cam.bShutterEnabled,
                    wizData.Cam.bFilterEnabled, wizData.Cam.bOverScanEnabled,
                    AutoZeroCheckBox.Checked);
                wizData.Cam.Close();
                UpdateUI();
            }
            catch (Exception)
            {
                wizData.Cam.Close();
            }
            Cursor.Current = Cursors.Default;
            UseWaitCursor = false;
        }

        /// <summary>
        /// Saves the current EEPROM contents to a binary file before asking for the EEPROM file to
        /// load.
        /// </summary>
        private void LoadEepromFile_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.SpecifyFilename;
            wizData.Cam.SaveEEPROMToBin();
            wizData.LoadFileType = WizData.LoadType.EepromBin;
            Close();
        }

        /// <summary>
        /// Saves the EEPROM first, then goes straight to the load progress step with a resource
        /// load, skipping the filename step.
        /// </summary>
        private void loadResButton_Click(object sender, EventArgs e)
        {
            wizData.Cam.SaveEEPROMToBin();
            wizData.LoadFileType = WizData.LoadType.Resource;
            wizData.WizState = WizData.WizardState.LoadProgress;
            Close();
        }

        /// <summary>
        /// Saves the EEPROM to a binary file, then moves on to the reboot step.
        /// </summary>
        private void saveEEPROMButton_Click(object sender, EventArgs e)
        {
            wizData.WizState = WizData.WizardState.Reboot;
            wizData.Cam.SaveEEPROMToBin();
            Close();
        }
    }
}
