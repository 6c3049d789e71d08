/*
 * Drives the whole updater through its pages on simulated cameras. Each test opens a Wizard, sets
 * control values and clicks buttons, then checks what the pages show and what the simulated camera
 * now holds: code checksum, settings memory, feature commands and restart count. The Firmware text
 * and the Xsvf builder are shared with RulesTests as load inputs. Disposing each Wizard closes
 * every page it opened, so the next test starts from a fresh Start page.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Xunit;

namespace TeldaNia
{
    public class WizardTests
    {
        /// <summary>A firmware file: XML header, then code records under upper address 0.</summary>
        internal const string Firmware =
            "<Firmware>\r\n<Title>Camera firmware</Title>\r\n<Version>6.3</Version>\r\n<Checksum>1a2b</Checksum>\r\n" +
            "<TargetModel>583</TargetModel>\r\n<TargetHWVersion>3</TargetHWVersion>\r\n<Hex>\r\n" +
            ":020000040000FA\r\n:0400000001020304F2\r\n:0400100005060708D2\r\n:00000001FF\r\n</Hex>\r\n</Firmware>\r\n";

        /// <summary>An XSVF file: reset, an instruction, then a 32-bit data shift whose TDO must read back expected.</summary>
        internal static byte[] Xsvf(uint tdi, uint expected)
        {
            // The fixed bytes are followed by the TDI word and the expected TDO word, then a final
            // 0x00.
            List<byte> x = new List<byte> { 0x07, 2, 0x12, 0, 0x12, 1, 0x02, 6, 0x09, 0x08, 0, 0, 0, 32, 0x01, 0xFF, 0xFF, 0xFF, 0xFF, 0x09 };
            // The bytes are reversed so that each 32-bit word goes most significant byte first
            // when BitConverter is little-endian. For example, 0x12345678 gives 12 34 56 78.
            x.AddRange(BitConverter.GetBytes(tdi).Reverse());
            x.AddRange(BitConverter.GetBytes(expected).Reverse());
            x.Add(0x00);
            return x.ToArray();
        }

        [Fact]
        public void StartListsTheCamerasAndShowsTheSelectedOne()
        {
            using (Wizard w = new Wizard())
            {
                Form1 start = w.Page<Form1>();
                ComboBox list = Wizard.Get<ComboBox>(start, "SelectCameraCB");
                // The default Wizard attaches two cameras, a 583 at index 0 and a 683 at index 1.
                // The first is selected at start.
                Assert.Equal(2, list.Items.Count);
                Assert.Equal(w.Serial500, Wizard.Get<TextBox>(start, "SerialTB").Text);
                Assert.Equal("583", Wizard.Get<TextBox>(start, "ModelTB").Text);
                Assert.Equal("20240115", Wizard.Get<TextBox>(start, "MFGDateTB").Text);
                Assert.Equal("05.04.02", Wizard.Get<TextBox>(start, "FWVersionTB").Text);
                Assert.Equal("PCB-3.00", Wizard.Get<TextBox>(start, "HWVersionTB").Text);
                list.SelectedIndex = 1;
                Assert.Equal(w.Serial600, Wizard.Get<TextBox>(start, "SerialTB").Text);
                Assert.Equal("FP-1.07", Wizard.Get<TextBox>(start, "FPGAVersionTB").Text);
                // The Update Firmware button is enabled while a camera is selected.
                Assert.True(Wizard.Get<Button>(start, "UpdateFWButton").Enabled);

                // Refresh re-reads the variable, so after it is changed only the 683 camera is
                // listed and selected.
                Environment.SetEnvironmentVariable("FTD2XX_SIM_CAMERAS", "683:" + w.Serial600);
                Wizard.Click(start, "RefreshButton");
                Assert.Equal(1, list.Items.Count);
                Assert.Equal(w.Serial600, Wizard.Get<TextBox>(start, "SerialTB").Text);
                Environment.SetEnvironmentVariable("FTD2XX_SIM_CAMERAS", "");
                Wizard.Click(start, "RefreshButton");
                // With nothing attached, the list shows "No Cameras", the serial box empties and
                // Advanced is disabled.
                Assert.Equal("No Cameras", list.Text);
                Assert.Equal("", Wizard.Get<TextBox>(start, "SerialTB").Text);
                Assert.False(Wizard.Get<Button>(start, "AdvancedCFGButton").Enabled);
                // A camera whose information block and settings memory name no model.
                string blank = "0080" + w.Serial500.Substring(4);
                Environment.SetEnvironmentVariable("FTD2XX_SIM_CAMERAS", ":" + blank);
                Wizard.Click(start, "RefreshButton");
                Assert.Equal(blank, Wizard.Get<TextBox>(start, "SerialTB").Text);
                Assert.Equal("", Wizard.Get<TextBox>(start, "ModelTB").Text);
                // Advanced stays enabled for a camera whose model is empty.
                Assert.True(Wizard.Get<Button>(start, "AdvancedCFGButton").Enabled);
                // The updater must have written its log file under the Personal folder by this
                // point.
                string log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "DORVILIA Camera Updater Log.txt");
                Assert.True(File.Exists(log));
            }
        }

        [Fact]
        public void StartWithNoCamerasSaysSo()
        {
            using (Wizard w = new Wizard(false))
            {
                Form1 start = w.Page<Form1>();
                Assert.Equal("No Cameras", Wizard.Get<ComboBox>(start, "SelectCameraCB").Text);
                Assert.False(Wizard.Get<Button>(start, "UpdateFWButton").Enabled);
                Assert.False(Wizard.Get<Button>(start, "AdvancedCFGButton").Enabled);
            }
        }

        [Fact]
        public void ExitEndsTheWizard()
        {
            using (Wizard w = new Wizard(false))
            {
                Wizard.Click(w.Page<Form1>(), "ExitButton");
                // Exit must both set the Exit state and close the Start page.
                Assert.Equal(WizData.WizardState.Exit, w.Data.WizState);
                Assert.Empty(Application.OpenForms.OfType<Form1>());
            }
        }

        [Fact]
        public void UpdateFirmwareLoadsTheFileThenOffersTheReboot()
        {
            using (Wizard w = new Wizard())
            {
                Wizard.Click(w.Page<Form1>(), "UpdateFWButton");
                // Load types the temporary file's path, clicks Next and waits until the progress
                // page enables its own Next.
                LoadProgressForm progress = w.Load(Wizard.TempFile("t2.hex", Encoding.ASCII.GetBytes(Firmware)));
                Assert.Equal("Update Completed Without Errors", Wizard.Status(progress));
                Assert.Equal(100, Wizard.Get<ProgressBar>(progress, "progressBar").Value);
                // 36 is the sum of the Firmware code bytes, 1+2+...+8.
                Assert.Equal(36u, Wizard.Camera(w.Serial500).CodeChecksum);
                Wizard.Click(progress, "NextButton");
                w.Page<RebootForm>();
            }
        }

        [Fact]
        public void AdvancedConfigurationWritesTheSettingsMemory()
        {
            using (Wizard w = new Wizard())
            {
                AdvConfigForm adv = w.Advanced(0);
                byte[] eeprom = Wizard.Camera(w.Serial500).Eeprom;
                CheckBox filter = Wizard.Get<CheckBox>(adv, "FilterWheelCheckBox");
                CheckBox overscan = Wizard.Get<CheckBox>(adv, "OverscanCheckBox");
                // The filter box is checked exactly when byte 0x4d of the settings memory is 0xFF.
                Assert.Equal(eeprom[0x4d] == 0xFF, filter.Checked);
                // FPGA loading is offered only for the 683 camera, not the 583.
                Assert.False(Wizard.Get<Button>(adv, "FPGAButton").Enabled);

                filter.Checked = !filter.Checked;
                // eeprom was read before the toggle, so this check relies on it reflecting the
                // write the checkbox makes at once.
                Assert.Equal(filter.Checked ? 0xFF : 0x00, eeprom[0x4d]);
                overscan.Checked = true;
                // Model 583: light 3326 plus 200 overscan columns, little-endian at 0x5B.
                Assert.Equal(3526, eeprom[0x5B] + (eeprom[0x5C] << 8));
                Assert.True(overscan.Checked);
                Wizard.Click(adv, "BackButton");
                w.Page<Form1>();

                Assert.True(Wizard.Get<Button>(w.Advanced(1), "FPGAButton").Enabled);
            }
        }

        [Fact]
        public void LoadFpgaPlaysTheXsvfFileOverJtag()
        {
            using (Wizard w = new Wizard())
            {
                // Index 1 is the 683 camera, the one whose FPGA button is enabled.
                Wizard.Click(w.Advanced(1), "FPGAButton");
                // Equal TDI and expected words make the readback match, unlike the mismatch test
                // in RulesTests.
                LoadProgressForm progress = w.Load(Wizard.TempFile("t4.xsvf", Xsvf(0x12345678, 0x12345678)));
                Assert.Equal("Update Completed Without Errors", Wizard.Status(progress));
            }
        }

        [Fact]
        public void LoadFeatureFileSendsItsCommands()
        {
            using (Wizard w = new Wizard())
            {
                AdvConfigForm adv = w.Advanced(0);
                // The feature button stays hidden until a Ctrl+Shift click on the page itself.
                Assert.False(Wizard.Get<Button>(adv, "FeatureButton").Visible);
                Wizard.CtrlShiftClick(adv);
                Wizard.Click(adv, "FeatureButton");
                ulong[] commands = { 0x0102030405060708, 0xF0E0D0C0B0A09080 };
                // Each command is written as 8 bytes in BitConverter order, so the file holds 16
                // bytes.
                LoadProgressForm progress = w.Load(Wizard.TempFile("t5.bin", commands.SelectMany(BitConverter.GetBytes).ToArray()));
                Assert.Equal("Update Completed Without Errors", Wizard.Status(progress));
                // Only the last two features are compared, in order, so any features the camera
                // held before the load are ignored.
                Assert.Equal(commands, Wizard.Camera(w.Serial500).Features.Skip(Wizard.Camera(w.Serial500).Features.Count - 2));
            }
        }

        [Fact]
        public void LoadEepromFileBacksUpThenLoadsTheImage()
        {
            using (Wizard w = new Wizard())
            {
                AdvConfigForm adv = w.Advanced(0);
                // The snapshot is cloned so that the later load cannot change the bytes that the
                // backup is compared with.
                byte[] before = (byte[])Wizard.Camera(w.Serial500).Eeprom.Clone();
                Wizard.CtrlShiftClick(adv);
                Wizard.Click(adv, "LoadEepromFile");
                // The backup must be on the Desktop, named after the serial, before the Select
                // File page is used.
                Assert.Equal(before, File.ReadAllBytes(Path.Combine(Wizard.Desktop, w.Serial500 + "_eeprom.bin")));
                // i*7 wraps when cast to byte. For example, i = 40 gives 280, which is stored as
                // 24.
                byte[] image = Enumerable.Range(0, 1024).Select(i => (byte)(i * 7)).ToArray();
                LoadProgressForm progress = w.Load(Wizard.TempFile("t6.bin", image));
                Assert.Equal("Update Completed Without Errors", Wizard.Status(progress));
                Assert.Equal(image, Wizard.Camera(w.Serial500).Eeprom);
            }
        }

        [Fact]
        public void LoadResourceFileLoadsTheBuiltInImage()
        {
            using (Wizard w = new Wizard())
            {
                AdvConfigForm adv = w.Advanced(1);
                Wizard.CtrlShiftClick(adv);
                Wizard.Click(adv, "loadResButton");
                // A resource load opens no Select File page, so the test goes straight to the
                // progress page.
                Assert.Equal("Update Completed Without Errors", Wizard.Status(w.Finish()));
                Stream resource = typeof(DORVILIACamera).Assembly.GetManifestResourceStream("TeldaNia.00601260_EepromDump.bin");
                // Only the first 1024 bytes of the embedded image are compared with the camera's
                // settings memory.
                byte[] image = new BinaryReader(resource).ReadBytes(1024);
                Assert.Equal(image, Wizard.Camera(w.Serial600).Eeprom);
            }
        }

        [Fact]
        public void SaveEepromWritesItToTheDesktopThenOffersTheReboot()
        {
            using (Wizard w = new Wizard())
            {
                AdvConfigForm adv = w.Advanced(0);
                Wizard.CtrlShiftClick(adv);
                Wizard.Click(adv, "saveEEPROMButton");
                Assert.Equal(Wizard.Camera(w.Serial500).Eeprom, File.ReadAllBytes(Path.Combine(Wizard.Desktop, w.Serial500 + "_eeprom.bin")));
                // After saving, the wizard moves on to the Reboot page.
                w.Page<RebootForm>();
            }
        }

        [Fact]
        public void RebootResetsTheCameraAndReturnsToSelectCamera()
        {
            using (Wizard w = new Wizard())
            {
                // Next on Advanced Configuration leads to the Reboot page without restarting the
                // camera, so the count is still 0.
                Wizard.Click(w.Advanced(0), "NextButton");
                Assert.Equal(0, Wizard.Camera(w.Serial500).Restarts);
                Wizard.Click(w.Page<RebootForm>(), "RebootButton");
                // The Reboot button restarts the camera exactly once and returns the wizard to the
                // Start page.
                Assert.Equal(1, Wizard.Camera(w.Serial500).Restarts);
                w.Page<Form1>();
            }
        }
    }
}
