/*
 * Finds DORVILIA cameras on FTDI USB ports, puts each one into its bootloader, reads its identity
 * and EEPROM, and sends firmware, EEPROM, feature and FPGA loads to it. ListCameras builds one
 * instance per supported port. Open is the step that most operations run first: it goes through
 * enterBootloader, reopens the port, asks for the 68-byte info block, refreshes the EEPROM copy
 * and works out readout words from the model. The load methods stream Intel HEX text through send,
 * wait for a one-character K or N verdict, and report through LoadProgress. All methods share one
 * FTDI handle, the status and byte-count fields and the EEPROM copy, and most load paths close the
 * handle when they end.
 */
using System;
using System.Collections;
using System.Text;
using System.IO;
using System.Diagnostics;
using System.Threading;
using System.Reflection;
using FTD2XX_NET;
using System.Collections.Generic;

namespace TeldaNia
{
	public class DORVILIACamera : ICameraEeprom
	{
		#region Local Variables
		private string desc = "";
		private string model = "";
		private string displayedModel = "";
		private string manDate = "";
		private string hwSerial = "";
		private string hwVersion = "";
		private string fwVersion = "";
		private string usbSerial = "";
		/// <summary>
		/// Full FTDI serial used to open the port; for the 600 series it keeps the trailing A that
		/// usbSerial drops.
		/// </summary>
		private string usbSerialToOpen = "";
		private string bootloaderVersion = "";
		/// <summary>
		/// Checksums parsed as hex from the info reply; both are reset to 0 when parsing fails.
		/// </summary>
		private uint   expectedCS;
		private uint   calcCS;
		private bool   hasFPGA;
		private bool   isSynchronous;
		/// <summary>
		/// Shared EEPROMSIZE scratch buffer for the bootloader handshake and the 68-byte info
		/// reply.
		/// </summary>
		private byte[] buff;
		/// <summary>
		/// Byte counts from the last FTDI call; several methods share them, so they only describe
		/// the most recent transfer.
		/// </summary>
		private uint   read;
		private uint   written;
		private string message = "";
		private FTDI ftdi;
		FTDI.FT_STATUS ftStatus;
		/// <summary>
		/// FTDI device IDs, vendor in the upper 16 bits and product in the lower, compared with
		/// each device's ID in ListCameras and open.
		/// </summary>
		private const int VIDPID500Series = 0x0403EB48;
		private const int VIDPID600Series = 0x0403EB49;
		private string fpgaVersion = "";
		/// <summary>
		/// Local copy of the camera EEPROM; readEEPROM refreshes it in place and
		/// GetEEPROMFromResources replaces it with a new array.
		/// </summary>
		private byte[] eeprom;
		private string eepromText;
		private const int EEPROMSIZE = 0x400;
		/// <summary>
		/// Byte offsets inside the EEPROM. The shutter, filter and auto-zero bytes read 0xFF when
		/// enabled; the overscan block at 0x57 holds three little-endian words, so 0x5B is its
		/// third, light word.
		/// </summary>
		private const int EEPROMShutterEnabled  = 0x004c;
		private const int EEPROMFilterEnabled   = 0x004d;
		private const int EEPROMOverscanLight   = 0x005b;
		private const int EEPROMOverscan        = 0x0057;
		private const int EEPROMAutoZeroEnabled = 0x009d;
		public bool bShutterEnabled;
		public bool bFilterEnabled;
		public bool bOverScanEnabled;
		public bool bAutoZeroEnabled;
		/// <summary>
		/// Readout words that Open computes from the model; the OS set is the overscan variant,
		/// written when overscan is enabled.
		/// </summary>
		private ushort usDarkAndLight;
		private ushort usSkip;
		private ushort usLight;
		private ushort usOSDarkAndLight;
		private ushort usOSSkip;
		private ushort usOSLight;
		/// <summary>
		/// Set only for 600-series parts, as the sibling port name ending in B.
		/// </summary>
		private string jtagPortID = "";
		private CameraFeatures cameraFeatures;

		#endregion

	    #region Static Constructors
	    /// <summary>
		/// ListCameras - Get array of DORVILIACamera objects referencing all supported cameras connected to this system.
		/// </summary>
		public static DORVILIACamera[] ListCameras()
		{
		    ArrayList cameras = new ArrayList();
		    uint numOfDevices = 0;
            FTDI ftdi = new FTDI();
            FTDI.FT_DEVICE_INFO_NODE[] deviceList;
            DORVILIACamera[] temp = null;
            try
            {
                // The info array is sized to the reported count; any status but FT_OK from
                // GetDeviceList makes the method return null rather than an empty array.
                ftdi.GetNumberOfDevices(ref numOfDevices);
                deviceList = new FTDI.FT_DEVICE_INFO_NODE[numOfDevices];
                if (ftdi.GetDeviceList(deviceList) != FTDI.FT_STATUS.FT_OK)
                {
                    return null;
                }

                for (uint i = 0; i < numOfDevices; i++)
                {
                    if (deviceList[i].ID == VIDPID500Series || deviceList[i].ID == VIDPID600Series)
                    {
                        string usbSerial = deviceList[i].SerialNumber;
                        if (deviceList[i].ID == VIDPID600Series)   //600 series have 2 sockets, we only want the DORVILIA port, not the JTAG port.
                        {
                            // Example: a 600-series chip showing ports 1234A and 1234B is listed
                            // once, as USB serial 1234 opened by 1234A. TrimEnd removes every
                            // trailing A, and the B port is left for JTAG.
                            if (deviceList[i].SerialNumber.EndsWith("B")) continue; 
                            if (usbSerial.EndsWith("A"))
                            {
                                usbSerial = usbSerial.TrimEnd(new char[] { 'A' });
                            }

                            Trace.WriteLine(String.Format("Camera {0} found.", usbSerial));
                        }
                        // Only the description and serials are known here; model, versions and
                        // EEPROM stay empty until Open succeeds.
                        cameras.Add(new DORVILIACamera(deviceList[i].Description, usbSerial, deviceList[i].SerialNumber));
                    }

                }
                temp = (DORVILIACamera[])cameras.ToArray(typeof(DORVILIACamera));
            }
            catch (FTDI.FT_EXCEPTION)
            {
                return null;
            }
		    return temp;
		}

		/// <summary>
		/// Creates the FTDI object without opening any device; buff and eeprom are both EEPROMSIZE
		/// bytes.
		/// </summary>
		public DORVILIACamera(string desc,
						 string usbSerial, string usbSerialToOpen)
		{
            this.ftdi = new FTDI();
            this.buff = new byte[EEPROMSIZE];
			this.desc = desc;
			this.usbSerial = usbSerial;
			this.usbSerialToOpen = usbSerialToOpen;
			expectedCS = 0;
			calcCS     = 0;
		    eeprom = new byte[EEPROMSIZE];
            cameraFeatures = new CameraFeatures(this);
		}

		#endregion

		#region Load Progress Event 
		/// <summary>
		/// Load methods invoke this event directly, so a handler must be attached before they are
		/// called.
		/// </summary>
		public delegate void LoadProgressEvent(Object source, LoadProgressArgs args);
		public event LoadProgressEvent LoadProgress;
		#endregion

		#region Root Camera Control
		/// <summary>
		/// Opens the port by serial and then configures it; returns false with message set if
		/// either step fails.
		/// </summary>
		private bool open(string sn)
		{
            uint id = 0;
			int tryCount = 10;
			Trace.WriteLine(String.Format("Opening Camera {0} .", usbSerialToOpen));


			// Open this camera
            while (true) //wait until port comes back.
			{
                try
                {
                    // tryCount counts down from 10, so ten open attempts are made, one second
                    // apart, before the eleventh pass throws into the catch.
                    if (tryCount-- == 0)
                    {
                        throw new Exception();
                    }
                    ftStatus = ftdi.OpenBySerialNumber(sn);
                    if (ftStatus == FTDI.FT_STATUS.FT_OK) break;
                    else Thread.Sleep(1000);
                }
                catch (Exception)
                {
                    message = "Cannot open camera";
                    Trace.WriteLine(message);
                    return false;
                }
			}

			// Set blocking mode and enable timeouts
			try
			{
			    // The ID of the opened device decides the mode. A 600-series part is put into bit
			    // mode 0x40, marked synchronous with an FPGA, and gets serial plus B as its JTAG
			    // port name.
			    ftStatus = ftdi.GetDeviceID(ref id);
                if (id == VIDPID600Series) //we have an fpga port
                {
                    ftStatus = ftdi.SetBitMode(0x00, 0x40);
                    if (ftStatus != FTDI.FT_STATUS.FT_OK)
                        throw new Exception();
                    isSynchronous = true;
                    hasFPGA = true;
                    jtagPortID = usbSerial + "B";
			    }
                else
			    {
                    isSynchronous = false;
			        hasFPGA = false;
			    }

                // Any failure in this block closes the handle again, so a false return leaves no
                // handle open from this call.
                ftStatus = ftdi.SetFlowControl(0x0100, 0x00, 0x00);
				if (ftStatus != FTDI.FT_STATUS.FT_OK)
					throw new Exception();
			}
			catch (Exception)
			{
                ftdi.Close();
                message = "Cannot initialize camera paramters";
			    Trace.WriteLine(message);
				return false;
			}

			return true;
		}

		/// <summary>
		/// Puts the camera in its bootloader, reconnects and reads its identity. On success the
		/// handle stays open with 5 s timeouts for the caller's next commands.
		/// </summary>
		public bool Open()
		{
			string response = "";
		    Trace.WriteLine("Public Open Started.");
			// enterBootloader closes the port before it returns, so a fresh open follows.
			if (!enterBootloader(usbSerialToOpen))
				return false;
            message = "Entry into Bootloader OK";
            Trace.WriteLine(message);
			Close();
            if (!open(usbSerialToOpen))
            {
                Thread.Sleep(1000);	//toggling rts/dtr leaves device off the bus for a bit
                if (!open(usbSerialToOpen))
                    return false;
            }
			ftStatus = ftdi.SetTimeouts(5000, 5000);

			for(int j = 6; true; )
			{
				try
				{
				    ftdi.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX | FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX);
					if (j-- == 0)
						throw new Exception();

					ftStatus = ftdi.Write("I",1 ,ref written);

					if (ftStatus != FTDI.FT_STATUS.FT_OK || written == 0)
						continue;

					Thread.Sleep(100);

					// The reply is accepted only if exactly 68 bytes arrive and it starts with L
					// or B.
					ftStatus = ftdi.Read(buff, 68, ref read);
					response = System.Text.Encoding.ASCII.GetString(buff, 0, 68);

					if (ftStatus != FTDI.FT_STATUS.FT_OK || read != 68)
						continue;
				    if (response[0] == 'L' || response[0] == 'B')
				        break;
				}
				catch(Exception)
				{
				    message = "Get Camera Info Timeout";
				    Trace.WriteLine(message);
                    Close();
                    return false;
				}
				Thread.Sleep(100);
			}

            // Refreshes the EEPROM copy while the bootloader session is open; the flag reads below
            // depend on it.
            readEEPROM();
		    try
		    {
			    // Fixed-width layout of the reply: bytes 0-11 bootloader version, 12-19 model,
			    // 20-27 date, 28-35 hardware serial, 36-43 hardware version, 44-51 firmware
			    // version, 52-59 and 60-67 the two hex checksums. A parse failure stops at that
			    // field: earlier fields keep their new values, later ones keep their old ones, and
			    // both checksums become 0.
			    bootloaderVersion = response.Substring(0, 12);
			    manDate = response.Substring(20, 8);
			    hwSerial = response.Substring(28, 8);
			    hwVersion = response.Substring(36, 8);
			    fwVersion = response.Substring(44, 8);
			    expectedCS = uint.Parse(response.Substring(52, 8), System.Globalization.NumberStyles.HexNumber);
			    calcCS = uint.Parse(response.Substring(60, 8), System.Globalization.NumberStyles.HexNumber);
			    
			    //We use product number in EEPROM to model, since a lot of cameras get misconfigured.
			    displayedModel = cameraFeatures.GetModelNumber();
			    model = response.Substring(12, 8);
			    model = model.TrimEnd(new char[] { ' ' });
                if (displayedModel == "")  
                    displayedModel = model;
		    }
		    catch (Exception)
		    {
		        expectedCS = 0;
                calcCS = 0;
		    }
            Trace.WriteLine(string.Format("Date of Manufacture {0}, Serial Number {1}, HW Version {2}, FW Version {3}, Model {4}, Bootloader Version {5}", manDate, hwSerial, hwVersion, fwVersion, displayedModel, bootloaderVersion));
            // Per-model skip, light and dark/light counts; they are used only to build the readout
            // words after the switch.
            ushort modelSkip = 0;
            ushort modelLight = 0;
            ushort modelDarkAndLight = 0;

            char[] spliter = "-".ToCharArray();
            // Model "632-XYZ" gives "632". The trailing non-digits after the last digit are then
            // cut off, so "6120A" matches "6120". A blank model stays "" and takes the default.
            string modelNumber = model.Split(spliter)[0];
            int found = modelNumber.LastIndexOfAny("0123456789".ToCharArray());
            if (found < 0)
                found = 0;
            // Model numbers that are not listed, such as 999, use the same values as 6120.
            switch (modelNumber.Substring(0, Math.Min(found + 1, modelNumber.Length)))
		    {
		        case "503":
		            modelSkip = 14;
		            modelLight = 768;
		            modelDarkAndLight = 14;
		            break;
		        case "504":
		        case "604":
		            modelSkip = 14;
		            modelLight = 768;
		            modelDarkAndLight = 14;
		            break;
                case "516":
                case "616":
                    modelSkip = 14;  //bias
                    modelLight = 1536;
                    modelDarkAndLight = 14; //bias
                    break;
                case "532":
                case "632":
		            modelSkip = 46;
		            modelLight = 2184;
		            modelDarkAndLight = 37;
                    break;
                case "520":
                case "620":
                    modelSkip = 24;
                    modelLight = 1600;
                    modelDarkAndLight = 24;
                    break;
                case "540":
                case "640":
                    modelSkip = 44;
                    modelLight = 2048;
                    modelDarkAndLight = 44;
                    break;
                case "583":
                case "683":
                    modelSkip = 43;
                    modelLight = 3326;
                    modelDarkAndLight = 79;
                    break;
                case "628":
                    modelLight = 1940;
                    modelSkip = 41;
                    modelDarkAndLight = 39;
                    break;
                case "660":
                    modelLight = 2758;
                    modelSkip = 41;
                    modelDarkAndLight = 39;
                    break;
                case "690":
                    modelLight = 3388;
                    modelSkip = 41;
                    modelDarkAndLight = 39;
                    break;
                case "6120":
                    modelLight = 4250;
                    modelSkip = 41;
                    modelDarkAndLight = 39;
                    break;
                default:
                    modelLight = 4250;
                    modelSkip = 41;
                    modelDarkAndLight = 39;
                    break;
			}

            // Worked example for 532: skip 46, light 2184 and dark 37 give usDarkAndLight
            // 46+2184+37 = 2267. The overscan set adds 200, giving usOSLight 2384 and
            // usOSDarkAndLight 2467. Every sum is cast to ushort, so a total above 65535 would
            // wrap.
            usSkip = modelSkip;
            usLight = modelLight;
            usDarkAndLight = (ushort)(modelSkip + modelLight + modelDarkAndLight);
            usOSSkip = modelSkip;
            usOSLight = (ushort)(modelLight + 200);
            usOSDarkAndLight = (ushort)(modelSkip + modelLight + modelDarkAndLight + 200);

            // Only the exact byte 0xFF counts as enabled; any other value reads as false.
            bShutterEnabled = (EEPROM[EEPROMShutterEnabled] == 0xFF);
		    bFilterEnabled = (EEPROM[EEPROMFilterEnabled] == 0xFF);
            bAutoZeroEnabled = (EEPROM[EEPROMAutoZeroEnabled] == 0xFF);

		    // Overscan is inferred, not stored: it counts as on when the light word at 0x5B equals
		    // this model's overscan light. For 532, bytes 0x50 0x09 there give 0x0950 = 2384,
		    // which matches.
		    bOverScanEnabled = (GetEEPROMWord(EEPROM, EEPROMOverscanLight) == usOSLight);

            // Get the FPGA revision -- don't fail if we can't read it
            fpgaVersion = "";
            // Sends V and reads 7 characters. Any failure only blanks fpgaVersion; Open still
            // returns true.
            if (hasFPGA)
            {
                try
                {
                    ftStatus = ftdi.Write("V", 1, ref written);
                    if (ftStatus != FTDI.FT_STATUS.FT_OK)
                       throw new Exception();

                    ftStatus = ftdi.Read(out fpgaVersion, 7, ref read);

                    if (ftStatus != FTDI.FT_STATUS.FT_OK)
                        throw new Exception();

                    Thread.Sleep(100);
                    Trace.WriteLine(String.Format("Currently loaded FPGA Version {0}", fpgaVersion));
                }
                catch (Exception)
                {
                    fpgaVersion = "";
                    Trace.WriteLine("Invalid FPGA revision.");
                }
            }
			return true;
		}

		/// <summary>
		/// Closes the handle and discards any exception, so it can be called whether or not a port
		/// is open; enterBootloader calls it at the start of every pass.
		/// </summary>
		public void Close()
		{
			Trace.WriteLine("Close Camera Connection.");
		    try
		    {
		        ftStatus = ftdi.Close();
		    }
		    catch (Exception)
		    {
		    }            
		}


        /// <summary>
        /// Enters the bootloader only to reboot the camera into normal firmware, then reopens
        /// without the bootloader and sends each feature command as an 8-byte packet, expecting one
        /// reply packet per command. The finally block closes the port on every path.
        /// </summary>
        public bool LoadFeatures(List<FeatureFile.Feature> ff)
        {
            Trace.WriteLine("Load Features Started.");
            try
            {
                //first enter bootloader.
                Trace.WriteLine("Load Feature, Enter Bootloader");
                // This early return, and the one at the reopen, give false without raising
                // LoadProgress; only exceptions report Failed.
                if (!Open()) return false;   //enter bootloader
                Trace.WriteLine("Reset out of Bootloader back to normal firmware");
                send("X"); //reboot out of the bootloader
                Trace.WriteLine("Close connection to camera");
                Close();
                Trace.WriteLine("Sleep for 3 seconds for reboot to complete");
                Thread.Sleep(5000); //give about 5 seconds for camera to reboot.
                Trace.WriteLine("Open new connection with no bootloader entry");
                if (!open(usbSerialToOpen)) return false;
                Trace.WriteLine("Send command packets");
                foreach (FeatureFile.Feature f in ff)
                {
                    foreach (ulong c in f.Commands)
                    {
                        byte[] commandLong = new byte[8];
                        byte[] extended = new byte[2];
                        byte commandReply = 0;
                        for (int index = 0; index < 8; index++)
                        {
                            // Little-endian split: command 0x0102 gives bytes 02 01 00 00 00 00 00
                            // 00, which sendPacket frames as 72 08 followed by those bytes.
                            commandLong[index] = (byte)(c >> (index * 8));
                        }
                        if (!(sendPacket(0x72, commandLong) && readPacket(ref commandReply, ref extended)))
                        {
                            throw new Exception();
                        }
                    }
                }
            }
            catch (Exception)
            {
                LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                Trace.WriteLine("Load Features Exception thrown.");
                return false;
            }
            finally
            {
                Close();
            }
            // Completed is raised after the finally block has already closed the port.
            LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Completed));
            return true;
        }

        /// <summary>
        /// Writes a firmware image through the bootloader: first the image's master checksum, then
        /// all HEX records in batches, then it waits for the camera's one-character verdict.
        /// </summary>
        public bool LoadFirmware(ref IntelHexFile hf)
        {
            Trace.WriteLine("Load Firmware Started.");
            try
            {
                if (!Open())
                {
                    LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.NoCamera));
                    return false;
                }

                LoadProgress(this, new LoadProgressArgs(10, LoadProgressArgs.LoadStatusEnum.Started));

                // Send the EPSO command
                IntelHexRecord ihr = IntelHexRecord.NewExtLinearAddressRecord(IntelHexFile.CHECKSUMOFFSET);
                // The extended linear address record selects the checksum area, so the data record
                // at 0x0000 that follows is stored there.
                send(ihr.ToString() + "\n");

                // Send the checksum command
                ihr = IntelHexRecord.NewDataRecord(0x0000, new List<byte>());
                int lenChecksum = hf.MasterChecksum.Length;
                // The checksum hex string is taken in byte pairs from the end: A1B2C3D4 gives D4
                // at i=0, then C3, B2, A1, so the data bytes are D4 C3 B2 A1.
                for (int i = 0; i < lenChecksum / 2; i++)
                    ihr.Data.Add(byte.Parse(hf.MasterChecksum.Substring(lenChecksum - i * 2 - 2, 2),
                        System.Globalization.NumberStyles.HexNumber));

                send(ihr.ToString() + "\n");
            }
            catch (Exception)
            {
                LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                Trace.WriteLine("Load Firmware Exception thrown.");
                Close();
                return false;
            }

            try
            {
                int upperBound = hf.HexRecords.Count;
                int linesSent = 0;
                StringBuilder combiner = new StringBuilder();
                foreach (IntelHexRecord ihr in hf.HexRecords)
                {
                    combiner.Append(ihr + "\n");
                    // Records go out 64 per write. Progress counts records, so 128 of 512 sent
                    // gives 25 percent, and any partial batch is flushed after the loop.
                    if (((++linesSent) % 64) == 0)
                    {
                        send(combiner.ToString());
                        combiner = new StringBuilder();
                    }
                    LoadProgress(this, new LoadProgressArgs((100 * linesSent / upperBound), LoadProgressArgs.LoadStatusEnum.Loading));
                }
                if (combiner.ToString().Length != 0) 
                    send(combiner.ToString());
                string response;
                // Reads one character at a time until 'K' or 'N' arrives. A read error, or a read
                // whose timeout ran out with no byte, throws and reports Failed.
                do
                {
                    ftStatus = ftdi.Read(out response, 1, ref read);
                    if (ftStatus != FTDI.FT_STATUS.FT_OK || read == 0)
                        throw new Exception();
                    if (response.Contains("K"))
                        LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Completed));
                    else if (response.Contains("N"))
                        LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                } while ((!response.Contains("K")) && (!response.Contains("N")));
                // Both K and N end the loop and lead to a true return; the N verdict shows only as
                // the Failed progress event.
                Close();
            }
            catch
            {
                LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                Trace.WriteLine("Load Firmware Second Stage Exception thrown.");
                Close();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Loads an FPGA image over JTAG. The camera's own handle is closed first, then the JTAG
        /// object is opened with this camera, loads the file and asserts reload; its progress
        /// events are re-raised as this camera's.
        /// </summary>
        public bool LoadFPGA(string filename)
        {
            JTAG jtag = new JTAG(new FTDIJTAGPort());
            Trace.WriteLine("Load FPGA Started.");

            try
            {
                jtag.LoadProgress += new JTAG.LoadProgressEvent(forwardLoadProgress);
                ftdi.Close();
                jtag.Open(this);
                jtag.Load(filename);
                jtag.AssertReload();
                jtag.Close();
                // The handler is removed on both the success and the failure path, so a repeated
                // call does not forward progress twice.
                jtag.LoadProgress -= new JTAG.LoadProgressEvent(forwardLoadProgress);
            }
            catch (Exception)
            {
                jtag.Close();
                jtag.LoadProgress -= new JTAG.LoadProgressEvent(forwardLoadProgress);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Re-raises with this camera as source, so listeners see one sender for every kind of
        /// load.
        /// </summary>
        private void forwardLoadProgress(object e, LoadProgressArgs args)
        {
            LoadProgress(this, args);
        }

		/// <summary>
		/// Writes the current EEPROM array, whatever its length, to HWSerial_eeprom.bin on the
		/// desktop; before Open has read a serial the name is just _eeprom.bin. IO errors propagate
		/// as exceptions.
		/// </summary>
		public bool SaveEEPROMToBin()
		{
			BinaryWriter bw = new BinaryWriter(new StreamWriter(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory),
                HWSerial + "_" + "eeprom.bin")).BaseStream);
            bw.Write(EEPROM);
            bw.Close();

			return true;
		}

        /// <summary>
        /// Replaces the eeprom array with a fixed embedded dump; the new array has the resource's
        /// length, not necessarily EEPROMSIZE.
        /// </summary>
        public bool GetEEPROMFromResources()
        {
            byte[] buffer;
            Assembly a = Assembly.GetExecutingAssembly();
            foreach (string name in a.GetManifestResourceNames())
            {
                Trace.WriteLine(name); //names are file name preceeded by TeldaNia.
            }
            string filename = "TeldaNia.00601260_EepromDump.bin";
            Stream stream = a.GetManifestResourceStream(filename);
            if (stream == null)
            {
                Trace.WriteLine("No Camera specific resource file found.");
                return false;
            }

            buffer = new byte[stream.Length];
            stream.Read(buffer, 0, (int)stream.Length);
            eeprom = buffer;
            return true;
        }

        /// <summary>
        /// Converts the embedded dump to HEX records and writes it to the camera through
        /// LoadEEPROM; returns false if no dump is embedded.
        /// </summary>
        public bool LoadResources()
		{
            Trace.WriteLine("Load Resources Started.");
            if (GetEEPROMFromResources())
            {
                IntelHexFile hf = IntelHexFile.FromEepromByteArray(ref eeprom);
                return LoadEEPROM(ref hf);
            }
			return false;
		}

		/// <summary>
		/// Writes the EEPROM-area records of a HEX file through the bootloader and waits for K or
		/// N; a failed Open reports NoCamera.
		/// </summary>
		public bool LoadEEPROM(ref IntelHexFile hf)
		{
            Trace.WriteLine("Load EEPROM Started.");
            try
            {
                if (!Open())
                    throw new Exception();
            }
            catch (Exception)
            {
                Close();
                LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.NoCamera));
                Trace.WriteLine("Load EEPROM Exception thrown.");
                return false;
            }

			
			try
			{
				int i = 0;
				int upperBound = hf.HexRecords.Count;
				StringBuilder combiner = new StringBuilder();
			    ushort ulba = 0;
				foreach(IntelHexRecord hex in hf.HexRecords)
                {				
                    // ulba holds the current extended linear address. It is updated before the
                    // filter, so the address record that switches to EEPROMOFFSET is itself sent.
                    // Records under any other address are skipped, except the end-of-file record.
                    if (hex.Type == IntelHexRecord.RecordType.ExtendedLinearAddress)
                        ulba = hex.Ulba;
                    // Only EEPROM Area
                    if (ulba == IntelHexFile.EEPROMOFFSET || hex.Type == IntelHexRecord.RecordType.EndOfFile)
                        combiner.Append(hex.ToString() + "\n");
                    i++;
                    // The buffer is sent and reset for every record, so records go out one write
                    // each (a skipped one as an empty write), and the check after the loop never
                    // finds text left over.
                    send(combiner.ToString());
                    combiner = new StringBuilder(); 
                    // Progress counts every record, skipped or not.
                    LoadProgress(this, new LoadProgressArgs((100 * i / upperBound), LoadProgressArgs.LoadStatusEnum.Loading));
                }
                if (combiner.ToString().Length != 0) 
                    send(combiner.ToString());

                string response = "";
                // Same one-character wait as LoadFirmware: a failed or empty read throws into the
                // catch, and either K or N ends the loop with a true return.
                do
                {
                    ftStatus = ftdi.Read(out response, 1, ref read);
                    if (ftStatus != FTDI.FT_STATUS.FT_OK || read == 0)
                        throw new Exception();

                    if (response.Contains("K"))
                      LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Completed));

                    if (response.Contains("N"))
                        LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                } while ((!response.Contains("N")) && (!response.Contains("K")));
                Close();
            }
			catch(Exception e1)
			{
			    Console.WriteLine(e1.ToString());
				LoadProgress(this, new LoadProgressArgs(100, LoadProgressArgs.LoadStatusEnum.Failed));
                Trace.WriteLine("Load EEPROM Second Stage Exception thrown.");
				Close();
				return false;
			}
			return true;
		}

		/// <summary>
		/// Enters the bootloader through Open without checking its result, sends X (the same
		/// command LoadFeatures uses to leave the bootloader), then closes.
		/// </summary>
		public void Reset()
		{
			uint written = 0;
            Trace.WriteLine("Camera Reset Started.");
			Open();
			ftStatus = ftdi.Write("X", 1, ref written);
			Close();
		}
		#endregion

		#region Properties
		public string BootloaderVersion
		{
			get
			{
				return bootloaderVersion;
			}
		}

		public string Description
		{
			get
			{
				return desc;
			}
		}
		
		public string JTAGPortID
		{
			get
			{
				return jtagPortID;
			}
		}

		public string Model
		{
		get { return model; }
		}

		public string DisplayedModel
		{
			get { return displayedModel; }
		}

		public string ManufactureDate
		{
		get { return manDate; }
		}

		public string USBSerial
		{
			get { return usbSerial; }
		}

		public string USBSerialToOpen
		{
			get { return usbSerialToOpen; }
		}

		public string HWSerial
		{
			get { return hwSerial; }
		}

		public string HWVersion
		{
			get { return hwVersion; }
		}

		public string FWVersion
		{
			get { return fwVersion; }
			set { fwVersion = value; }
		}

		/// <summary>
		/// The uint checksum widened to long; it is 0 when the info reply could not be parsed.
		/// </summary>
		public long CalculatedCheckSum
		{
			get { return calcCS; }
		}

		public long ExpectedCheckSum
		{
			get { return expectedCS; }
		}

		public string Message
		{
			get { return message; }
		}

		public override string ToString()
		{
			return desc + " Serial# " + usbSerial;
		}

		public bool HasFPGA
		{
			get { return hasFPGA; }
		}

		public bool IsSynchronous
		{
			get { return isSynchronous; }
		}
		public string FPGAVersion
		{ get { return fpgaVersion; } }

		/// <summary>
		/// Raw text of the last EEPROM read, three characters per byte.
		/// </summary>
		public string EEPROMText
		{ get { return eepromText; } }

		/// <summary>
		/// Returns the live array, not a copy: readEEPROM rewrites it in place, and
		/// GetEEPROMFromResources swaps in a different array.
		/// </summary>
		public byte[] EEPROM
		{ get { return eeprom; } }
		#endregion

        #region ICameraEEPROM
        /// <summary>
        /// Out-of-range addresses return 0 without touching the port; otherwise the whole EEPROM is
        /// reread for each byte over the currently open handle. If that read fails, the last copy
        /// is used.
        /// </summary>
        byte ICameraEeprom.EepromRead(ushort address)
        {
            if (address >= EEPROMSIZE) return 0x00;
            readEEPROM();
            return eeprom[address];
        }

        /// <summary>
        /// Writes one byte as an address record plus a one-byte data record, then rereads so the
        /// copy reflects the camera. It needs an open bootloader session, and send throws on a USB
        /// failure.
        /// </summary>
        void ICameraEeprom.EepromWrite(ushort address, byte value)
        {
            List<byte> dataBytes = new List<byte> { value };
            IntelHexRecord addressRecord = IntelHexRecord.NewExtLinearAddressRecord(IntelHexFile.EEPROMOFFSET);
            IntelHexRecord ihr = IntelHexRecord.NewDataRecord(address, dataBytes);
            send(addressRecord.ToString() + "\n");
            send(ihr.ToString() + "\n");
            readEEPROM();
        }
        int ICameraEeprom.EepromLength
        {
            get { return EEPROMSIZE; }
        }

        /// <summary>
        /// Refreshes, then returns the live array, shared the same way as EEPROM.
        /// </summary>
        byte[] ICameraEeprom.EepromToByteArray()
        {
            readEEPROM();
            return eeprom;
        }
        #endregion
		
        #region Helpers

        /// <summary>
        /// Little-endian word: eeprom[address] is the low byte and eeprom[address+1] the high byte,
        /// so address+1 must lie inside the array.
        /// </summary>
        private UInt16 GetEEPROMWord(byte[] eeprom, ushort address)
        {
            return (ushort)((eeprom[address+1] << 8) + eeprom[address]);
        }

        /// <summary>
        /// Sends Z and expects the EEPROM back as text, three characters per byte with the first
        /// two being hex digits. 1024 bytes need 3072 characters, and the buffer allows two more.
        /// Errors are only traced; eeprom keeps its old contents except for bytes parsed before a
        /// bad one.
        /// </summary>
        private void readEEPROM()
        {
            byte[] buffer = new byte[EEPROMSIZE*3+2];
            uint read = 0;
            uint written = 0;

            try
            {
                buffer[0] = 0x00;
                ftStatus = ftdi.Write("Z", 1, ref written);
                if (ftStatus != FTDI.FT_STATUS.FT_OK)
                    throw new Exception();

                ftStatus = ftdi.Read(buffer, EEPROMSIZE*3+2, ref read);
                // A short reply is not parsed, so it cannot overwrite part of the last good copy.
                if (ftStatus != FTDI.FT_STATUS.FT_OK || read < EEPROMSIZE*3)
                    throw new Exception();
                // eepromText is set before parsing, so it holds the reply even if a byte then
                // fails to parse.
                eepromText = System.Text.Encoding.ASCII.GetString(buffer, 0, EEPROMSIZE*3);

                for (int i = 0; i < EEPROMSIZE; i++)
                    eeprom[i] = byte.Parse(eepromText.Substring(i*3, 2), System.Globalization.NumberStyles.HexNumber);
            }
            catch (Exception)
            {
                Trace.WriteLine("Read EEPROM Error");
            }
        }


		/// <summary>
		/// Writes the shutter, filter and auto-zero flags and the six-byte readout block, choosing
		/// the overscan or the normal words, then rereads. The words come from Open, so they are
		/// all zero until Open has parsed a model. Failures are traced and swallowed, so the caller
		/// gets no signal.
		/// </summary>
		public void UpdateEEPROMSettings(bool bShutterEn, bool bFilterEn, bool bOverScanEn, bool bAutoZero)
		{
			try
			{
				IntelHexRecord addressRecord = IntelHexRecord.NewExtLinearAddressRecord(IntelHexFile.EEPROMOFFSET);
				IntelHexRecord shutterRecord;

				List<byte> dataBytes = new List<byte>(1);
				dataBytes.Add((byte)(bShutterEn ? 0xff : 0x00));
				shutterRecord = IntelHexRecord.NewDataRecord(EEPROMShutterEnabled, dataBytes);
				dataBytes = new List<byte>(1);
				dataBytes.Add((byte)(bFilterEn ? 0xff : 0x00));
				IntelHexRecord filterRecord = IntelHexRecord.NewDataRecord(EEPROMFilterEnabled, dataBytes);
				dataBytes = new List<byte>(1);
                dataBytes.Add((byte)(bAutoZero ? 0xff : 0x00));
                IntelHexRecord autoZeroRecord = IntelHexRecord.NewDataRecord(EEPROMAutoZeroEnabled, dataBytes);

				// Three little-endian words in the order dark/light, skip, light, stored at 0x57,
				// 0x59 and 0x5B; for example, 532 without overscan writes 2267 as DB 08.
				dataBytes = new List<byte>(6);
				if (bOverScanEn)
				{
					dataBytes.Add((byte)((usOSDarkAndLight & 0x00ff)));
					dataBytes.Add((byte)((usOSDarkAndLight >> 8)));
					dataBytes.Add((byte)((usOSSkip & 0x00ff)));
					dataBytes.Add((byte)((usOSSkip >> 8)));
					dataBytes.Add((byte)((usOSLight & 0x00ff)));
					dataBytes.Add((byte)((usOSLight >> 8)));
				}
				else
				{
					dataBytes.Add((byte)((usDarkAndLight & 0x00ff)));
					dataBytes.Add((byte)((usDarkAndLight >> 8)));
					dataBytes.Add((byte)((usSkip & 0x00ff)));
					dataBytes.Add((byte)((usSkip >> 8)));
					dataBytes.Add((byte)((usLight & 0x00ff)));
					dataBytes.Add((byte)((usLight >> 8)));
				}

				IntelHexRecord overscanRecord = IntelHexRecord.NewDataRecord(EEPROMOverscan, dataBytes);
                // The address record must go first so that the data records' 16-bit offsets fall
                // in the EEPROM area.
                send(addressRecord.ToString() + "\n");
				send(shutterRecord.ToString() + "\n");
				send(filterRecord.ToString() + "\n");
				send(overscanRecord.ToString() + "\n");
                send(autoZeroRecord.ToString() + "\n");

                readEEPROM();

			}
			catch (Exception)
			{
                Trace.WriteLine("Load Update EEPROM Exception thrown.");
			}
		}

	
        /// <summary>
        /// Frames a packet as a command byte, a length byte, then the data; the length is held in
        /// one byte. Returns false unless the whole frame is written.
        /// </summary>
        private Boolean sendPacket(byte command, byte[] data)
		{
			byte[] dataBuffer = new byte[data.Length + 2];
            dataBuffer[0] = command;
			dataBuffer[1] = (byte)data.Length;
            for (int i = 0; i < data.Length; i++)
			{
                dataBuffer[i+2] = data[i];
			}

			ftStatus = ftdi.Write(dataBuffer, dataBuffer.Length, ref written);
			if (ftStatus != FTDI.FT_STATUS.FT_OK || written != (UInt32)dataBuffer.Length)
				return false;

			return true;
		}

        /// <summary>
        /// Reads a two-byte header, then a payload of the stated length; with length 0,
        /// extendedData is left as passed. Only the status is checked, not how many bytes arrived.
        /// </summary>
        private Boolean readPacket(ref byte command, ref byte[] extendedData)
		{
			byte[] headerBuffer = new byte[2];

			ftStatus = ftdi.Read(headerBuffer, 2, ref read);
			if (ftStatus != FTDI.FT_STATUS.FT_OK)
				return false;

            command = headerBuffer[0];

            byte payloadLength = headerBuffer[1];

            if (payloadLength > 0)
            {
                extendedData = new byte[payloadLength];
                ftStatus = ftdi.Read(extendedData, payloadLength, ref read); 
            }

			if (ftStatus != FTDI.FT_STATUS.FT_OK)
				return false;
			return true;
		}

		/// <summary>
		/// Throws on any non-OK status; the load methods turn that into a Failed report.
		/// </summary>
		private void send(string text)
		{
			uint written = 0;
            ftStatus = ftdi.Write(text, (uint)text.Length, ref written);

            if (ftStatus != FTDI.FT_STATUS.FT_OK)
                throw new Exception("USB Send Failure " + ftStatus.ToString());
		}

		/// <summary>
		/// Reads three bytes and returns the third as a decimal string (byte 5 gives "5"), or "" if
		/// fewer than three arrive.
		/// </summary>
		private string getResponse()
		{
			byte[] buffer = new byte[3];

			ftStatus = ftdi.Read(buffer, 3, ref read);
			if (ftStatus != FTDI.FT_STATUS.FT_OK)
				throw new Exception("USB Read Failure " + ftStatus.ToString());

			if (read == 3)
				return buffer[2].ToString();
			else
				return "";
		}


		#endregion

		#region Bootloader
		/// <summary>
		/// Makes up to six passes. Each pass closes and reopens the port, sends the two-byte
		/// request in buff and reads a three-byte reply; exactly three bytes starting with 0x21 end
		/// the loop. Because open retries ten times a second apart, a missing camera can take about
		/// a minute to return false.
		/// </summary>
		private bool enterBootloader(string sn)
		{
			int tryCount = 6;
            Trace.WriteLine("Enter Bootloader Started.");
			for(;true;)
			{
			    try
			    {
                    Close();
                    if (tryCount-- == 0) throw new Exception(); 
				    if (!open(sn)) continue;

				    ftStatus = ftdi.SetTimeouts(5000, 5000);
				    if (ftStatus != FTDI.FT_STATUS.FT_OK) continue;
				
				    buff[0] = 0x21;
				    buff[1] = 0;
				    buff[2] = 0;
				    ftStatus = ftdi.Write(buff, 2, ref written);

				    if (ftStatus != FTDI.FT_STATUS.FT_OK) continue;

				    ftStatus = ftdi.Read(buff, 3, ref read);

				    if (ftStatus != FTDI.FT_STATUS.FT_OK) continue;
				    if (read == 3 && buff[0] == 0x21) break;
			    }
			    catch (Exception)
			    {
                    message = "Unable to enter bootloader ";
                    Trace.WriteLine("Failed to Enter the Bootloader");
			        Close();
			        return false;
			    }

			}
			// The third reply byte is a status: 0 means success, and any other value is turned
			// into a busy message and a false return. The port is closed before every return.
			if (buff[2] != 0)
			{
				// Got a BUSY response from the camera
				switch(buff[2])
				{
					case 1:
						message = "Camera is timing an exposure, ignoring command";
                        Trace.WriteLine(message);
						break;
						case 2:
						message = "Temperature regulation is active, ignoring command";
                        Trace.WriteLine(message);
						break;
					case 3:
						message = "One or more timed guider operations is active, ignoring command";
                        Trace.WriteLine(message);
						break;
					default:
						message = "Error opening camera, ignoring commmand";
                        Trace.WriteLine(message);
						break;
				}
                Close();
				return false;
			}
            Close();
			return true;
		}
		#endregion
	}
}
