/*
 * Tests the layers under the pages. Loader and DORVILIACamera are run against one simulated camera
 * at a time, and Intel HEX records and files are checked with their checksums, key encryption and
 * EEPROM images. The tests also cover progress status texts and loads that must end in Failed.
 * Attach replaces FTD2XX_SIM_CAMERAS so that only one camera, with a new serial, is listed. The
 * firmware text and the XSVF builder come from WizardTests.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using FTD2XX_NET;
using Xunit;
using Status = TeldaNia.LoadProgressArgs.LoadStatusEnum;

namespace TeldaNia
{
    public class RulesTests
    {
        /// <summary>
        /// Shared by every Attach call in the run and incremented before use, so no two calls
        /// return the same serial.
        /// </summary>
        private static int count;

        /// <summary>A fresh simulated camera of this model, attached alone.</summary>
        private static string Attach(string model)
        {
            // D4 pads the counter to four digits. The second call, for example, gives "00700002".
            string serial = String.Format("0070{0:D4}", ++count);
            // The whole variable is replaced, with the model before the colon and the serial after
            // it, so the camera just named is the only one attached.
            Environment.SetEnvironmentVariable("FTD2XX_SIM_CAMERAS", model + ":" + serial);
            return serial;
        }

        [Fact]
        public void LoaderPutsFirmwareOntoTheCameraWithThatSerial()
        {
            string serial = Attach("583");
            Loader loader = new Loader();
            List<Status> seen = new List<Status>();
            loader.LoadProgress += (s, a) => seen.Add(a.LoadStatus);
            // The checksum string is the 16-digit form that the Firmware header's "1a2b" is parsed
            // to.
            FirmwareSet.Firmware fw = new FirmwareSet.Firmware { Checksum = "0000000000001A2B", Hex = WizardTests.Firmware };
            Assert.True(loader.LoadHex(serial, ref fw));
            // 36 is the sum of the code bytes in the two Firmware data records: 1+2+...+8.
            Assert.Equal(36u, FTDI.Camera(serial).CodeChecksum);
            Assert.Equal(Status.Completed, seen.Last());

            // i*3 wraps when cast to byte. For example, i = 100 gives 300, which is stored as 44.
            byte[] image = Enumerable.Range(0, 1024).Select(i => (byte)(i * 3)).ToArray();
            // The image is turned into Intel HEX text, one record per line, and carried in a
            // Firmware value's Hex field.
            FirmwareSet.Firmware ee = new FirmwareSet.Firmware { Hex = String.Join("\n", IntelHexFile.FromEepromByteArray(ref image).HexRecords) };
            Assert.True(loader.LoadEEPROM(serial, ref ee));
            Assert.Equal(image, FTDI.Camera(serial).Eeprom);

            FirmwareSet.Firmware empty = new FirmwareSet.Firmware();
            // A Firmware with no Hex text must make LoadHex return false.
            Assert.False(loader.LoadHex(serial, ref empty));
        }

        [Fact]
        public void IntelHexFileReadsEncryptsAndWritesBack()
        {
            IntelHexFile hf = IntelHexFile.FromString(WizardTests.Firmware);
            Assert.Equal("Camera firmware", hf.Title);
            Assert.Equal("6.3", hf.Version);
            // The header's "1a2b" comes back padded to 16 uppercase hex digits.
            Assert.Equal("0000000000001A2B", hf.MasterChecksum);
            Assert.Equal("583", hf.TargetModel);
            // Four records: the upper address record, two data records and end of file.
            Assert.Equal(4, hf.HexRecords.Count);
            // Over the whole 16-bit range the sum is that of every code byte, 36.
            Assert.Equal(36, hf.CheckSum(0x0000, 0xFFFF));

            // With no code and an empty key, both words are zero: TEA's published test vector.
            IntelHexFile blank = IntelHexFile.FromString("");
            blank.encryptChecksum("");
            Assert.Equal("94BAA94041EA3A0A", blank.MasterChecksum);
            // After encryption with a key, a round trip through a file must keep both the master
            // checksum and every record's text, and the checksum must no longer equal the plain
            // one.
            hf.encryptChecksum("camera key");
            string path = Path.Combine(Path.GetTempPath(), "t11.hex");
            hf.ToFile(path);
            IntelHexFile back = IntelHexFile.FromFile(path);
            Assert.Equal(hf.MasterChecksum, back.MasterChecksum);
            Assert.NotEqual("0000000000001A2B", back.MasterChecksum);
            Assert.Equal(hf.HexRecords.Select(r => r.ToString()), back.HexRecords.Select(r => r.ToString()));
            // Writing into a folder that does not exist must throw some IOException subtype.
            Assert.ThrowsAny<IOException>(() => hf.ToFile(Path.Combine(Path.GetTempPath(), "no such folder", "t11.hex")));

            byte[] settings = Enumerable.Range(0, 40).Select(i => (byte)i).ToArray();
            File.WriteAllBytes(path, settings);
            // The file path and the byte-array path must give the same records. These are the
            // upper address 0x00F0, then data split 16, 16 and 8 bytes, then end of file. The
            // first data checksum is 0x10 + (0+1+...+15 = 0x78) = 0x88, whose two's complement is
            // 0x78.
            foreach (IntelHexFile ee in new[] { IntelHexFile.FromEepromBinFile(path), IntelHexFile.FromEepromByteArray(ref settings) })
            {
                Assert.Equal(new[] { ":0200000400F00A", ":10000000000102030405060708090A0B0C0D0E0F78",
                    ":10001000101112131415161718191A1B1C1D1E1F68", ":080020002021222324252627BC", ":00000001FF" },
                    ee.HexRecords.Select(r => r.ToString()));
            }
        }

        [Fact]
        public void HexRecordsParseOnlyWithTheirChecksumAndWriteItBack()
        {
            // Checksum: 04+01+02+03+04 = 0x0E, and 0x100 - 0x0E = 0xF2.
            IntelHexRecord data = new IntelHexRecord(":0400000001020304F2");
            Assert.True(data.IsValid);
            Assert.Equal(IntelHexRecord.RecordType.Data, data.Type);
            Assert.Equal(new byte[] { 1, 2, 3, 4 }, data.Data);
            Assert.Equal(":0400000001020304F2", data.ToString());
            Assert.Equal(0xF2, data.CheckSum);
            // Setting Offset recomputes the checksum: the byte sum becomes 0x12, giving 0xEE.
            data.Offset = 0x0004;
            Assert.Equal(":0400040001020304EE", data.ToString());

            // A wrong checksum, a truncated record and text that is not a record must all be
            // invalid.
            Assert.False(new IntelHexRecord(":0400000001020304F3").IsValid);
            Assert.False(new IntelHexRecord(":04000000010203").IsValid);
            Assert.False(new IntelHexRecord("<Hex>").IsValid);
            // A type 05 record must also round-trip unchanged.
            IntelHexRecord start = new IntelHexRecord(":0400000500000000F7");
            Assert.Equal(":0400000500000000F7", start.ToString());
            Assert.Equal(0xF7, start.CheckSum);

            IntelHexRecord address = new IntelHexRecord(":020000040010EA");
            // Ulba is read from the type 04 record's two data bytes.
            Assert.Equal(0x0010, address.Ulba);
            Assert.Equal(":0200000400F00A", IntelHexRecord.NewExtLinearAddressRecord(0x00F0).ToString());
            // 01+00+4C+00+FF = 0x14C. Its low byte 0x4C gives the checksum 0xB4.
            Assert.Equal(":01004C00FFB4", IntelHexRecord.NewDataRecord(0x004C, new List<byte> { 0xFF }).ToString());
            Assert.Equal(":00000001FF", IntelHexRecord.EndOfFileRecord().ToString());
        }

        [Fact]
        public void HexFileKeepsCodeChecksumAndEepromSegmentsAndMovesTheFourByteRecord()
        {
            IntelHexFile hf = IntelHexFile.FromString(
                ":0400000001020304F2\n" +     // code at 0, moved to 4
                ":020000040010EA\n:01000000639C\n" +  // another segment: dropped with its address record
                ":0200000400E01A\n:0400000011111111B8\n" +  // checksum segment, not moved
                ":0200000400F00A\n:01004C00FFB4\n:00000001FF\n");
            Assert.Equal(new[] { ":0400040001020304EE", ":0200000400E01A", ":0400000011111111B8",
                ":0200000400F00A", ":01004C00FFB4", ":00000001FF" }, hf.HexRecords.Select(r => r.ToString()));
            // After the move, the code bytes 1, 2, 3 and 4 sit at 4 to 7 and sum to 10. The bytes
            // at 5 and 6 are 2 and 3.
            Assert.Equal(10, hf.CheckSum(0x0004, 0xFFFF));
            Assert.Equal(5, hf.CheckSum(0x0005, 0x0006));
            // Addresses include the upper 16 bits from the type 04 record. 0x00E0 gives
            // 0x00E00000, where four 0x11 bytes sum to 0x44.
            Assert.Equal(0x44, hf.CheckSum(0x00E00000, 0x00E00003));
            Assert.Equal(0xFF, hf.CheckSum(0x00F0004C, 0x00F0004C));
        }

        [Fact]
        public void LoadProgressStatusesHaveTheirTexts()
        {
            // A value outside the enum, such as (Status)9, must give an empty string.
            Assert.Equal(new[] { "Unknown Status", "No Camera", "Update started", "Update in Progress. Do Not Interrupt",
                "Update Completed Without Errors", "Update Failed", "" },
                new[] { Status.Unknown, Status.NoCamera, Status.Started, Status.Loading, Status.Completed, Status.Failed, (Status)9 }
                    .Select(s => new LoadProgressArgs(0, s).ToString()));
        }

        [Fact]
        public void LoadsThatTheCameraNeverAnswersFail()
        {
            Attach("583");
            DORVILIACamera cam = DORVILIACamera.ListCameras().Single();
            List<Status> seen = new List<Status>();
            cam.LoadProgress += (s, a) => seen.Add(a.LoadStatus);
            IntelHexFile notFirmware = IntelHexFile.FromString("not a firmware file\n");
            // Both the firmware path and the EEPROM path get the same text that is not HEX.
            foreach (Func<bool> load in new Func<bool>[] { () => cam.LoadFirmware(ref notFirmware), () => cam.LoadEEPROM(ref notFirmware) })
            {
                seen.Clear();
                // The one-minute Wait makes a load that hangs fail the test instead of blocking
                // it. True from Wait means the task finished.
                Task<bool> loading = Task.Run(load);
                Assert.True(loading.Wait(TimeSpan.FromMinutes(1)));
                Assert.False(loading.Result);
                // A Failed event must be the last one raised, even though the camera never
                // answers.
                Assert.Equal(Status.Failed, seen.Last());
            }
        }

        [Fact]
        public void FpgaLoadFailsWhenTdoDoesNotMatch()
        {
            Attach("683");
            DORVILIACamera cam = DORVILIACamera.ListCameras().Single();
            // First checks that the 683 camera opens, then closes it before the load.
            Assert.True(cam.Open());
            cam.Close();
            List<Status> seen = new List<Status>();
            cam.LoadProgress += (s, a) => seen.Add(a.LoadStatus);
            string path = Path.Combine(Path.GetTempPath(), "mismatch.xsvf");
            // The expected word differs from the TDI word in its lowest bit, whereas the passing
            // FPGA test in WizardTests passes equal words.
            File.WriteAllBytes(path, WizardTests.Xsvf(0x12345678, 0x12345679));
            Assert.False(cam.LoadFPGA(path));
            Assert.Equal(Status.Failed, seen.Last());
        }
    }
}
