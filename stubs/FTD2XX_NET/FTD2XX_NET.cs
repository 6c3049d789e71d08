// Stand-in for FTD2XX_NET, the managed wrapper of the FTDI USB driver (Windows only, not to be
// had here, and there is no FTDI chip). The devices it lists are simulated cameras, named by the
// environment variable FTD2XX_SIM_CAMERAS as MODEL:SERIAL pairs split by commas, for example
// "583:00501234,683:00601260". A model starting with 6 is a 600-series camera: two devices, its
// serial with A (the camera) and B (its JTAG port, looped back so TDO is the TDI just shifted).
using System;
using System.Collections.Generic;
using System.Text;

namespace FTD2XX_NET
{
    public class FTDI
    {
        /// <summary>
        /// Only four of the library's status values are defined here, with the same numbers; the
        /// library defines more.
        /// </summary>
        public enum FT_STATUS { FT_OK = 0, FT_INVALID_HANDLE = 1, FT_DEVICE_NOT_FOUND = 2, FT_IO_ERROR = 4 }

        public class FT_DEVICE_INFO_NODE
        {
            public uint ID;
            public string SerialNumber;
            public string Description;
        }

        public class FT_EXCEPTION : Exception
        {
            public FT_EXCEPTION(string message) : base(message) { }
        }

        public class FT_PURGE
        {
            public const uint FT_PURGE_RX = 1;
            public const uint FT_PURGE_TX = 2;
        }

        public class FT_FLOW_CONTROL
        {
            public const ushort FT_FLOW_RTS_CTS = 0x0100;
        }

        private static readonly Dictionary<string, SimulatedCamera> cameras = new Dictionary<string, SimulatedCamera>();
        private SimulatedDevice device;

        /// <summary>The devices attached now, as the environment variable names them.</summary>
        private static List<SimulatedDevice> attached()
        {
            List<SimulatedDevice> list = new List<SimulatedDevice>();
            string spec = Environment.GetEnvironmentVariable("FTD2XX_SIM_CAMERAS") ?? "";
            lock (cameras)
            {
                foreach (string entry in spec.Split(new char[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    string[] parts = entry.Trim().Split(':');
                    if (parts.Length != 2) continue;
                    SimulatedCamera cam;
                    if (!cameras.TryGetValue(parts[1], out cam))
                        cameras[parts[1]] = cam = new SimulatedCamera(parts[0], parts[1]);
                    list.AddRange(cam.Devices);
                }
            }
            return list;
        }

        /// <summary>The simulated camera with this serial number, once it has been listed.</summary>
        public static SimulatedCamera Camera(string serial)
        {
            lock (cameras) return cameras[serial];
        }

        public FT_STATUS GetNumberOfDevices(ref uint devcount)
        {
            // The list is rebuilt from the environment variable on every call. A camera already
            // made for a serial keeps its state, so what it was sent earlier is still there.
            devcount = (uint)attached().Count;
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS GetDeviceList(FT_DEVICE_INFO_NODE[] devicelist)
        {
            List<SimulatedDevice> list = attached();
            if (devicelist.Length < list.Count) throw new FT_EXCEPTION("The device list array is too small.");
            for (int i = 0; i < list.Count; i++)
                devicelist[i] = new FT_DEVICE_INFO_NODE { ID = list[i].ID, SerialNumber = list[i].Serial, Description = list[i].Description };
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS OpenBySerialNumber(string serialnumber)
        {
            device = attached().Find(d => d.Serial == serialnumber);
            if (device == null) return FT_STATUS.FT_DEVICE_NOT_FOUND;
            device.Reset();
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS Close()
        {
            device = null;
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS CyclePort() { return Close(); }

        public FT_STATUS ResetDevice() { return status(); }

        private FT_STATUS status() { return device == null ? FT_STATUS.FT_INVALID_HANDLE : FT_STATUS.FT_OK; }

        public FT_STATUS GetDeviceID(ref uint DeviceID)
        {
            if (device != null) DeviceID = device.ID;
            return status();
        }

        public FT_STATUS SetBitMode(byte Mask, byte BitMode)
        {
            // The Mask argument is ignored, and the only mode tracked is whether 0x02 (MPSSE) was
            // chosen, which the JTAG device needs before it answers anything. The library passes
            // both values to the chip.
            if (device != null) device.Mpsse = BitMode == 0x02;
            return status();
        }

        /// <summary>
        /// These settings calls ignore their arguments and only report whether a device is open,
        /// where the library hands them on to the driver.
        /// </summary>
        public FT_STATUS SetFlowControl(ushort FlowControl, byte Xon, byte Xoff) { return status(); }
        public FT_STATUS SetTimeouts(uint ReadTimeout, uint WriteTimeout) { return status(); }
        public FT_STATUS InTransferSize(uint InTransferSize) { return status(); }
        public FT_STATUS SetCharacters(byte EventChar, bool EventCharEnable, byte ErrorChar, bool ErrorCharEnable) { return status(); }
        public FT_STATUS SetLatency(byte Latency) { return status(); }

        public FT_STATUS Purge(uint purgemask)
        {
            // An RX purge here also drops bytes written but not yet a whole command, and a TX
            // purge does nothing; the library clears the chip's buffers.
            if (device != null && (purgemask & FT_PURGE.FT_PURGE_RX) != 0) device.Reset();
            return status();
        }

        public FT_STATUS GetRxBytesAvailable(ref uint RxQueue)
        {
            if (device != null) RxQueue = (uint)device.Rx.Count;
            return status();
        }

        public FT_STATUS Write(byte[] dataBuffer, int numBytesToWrite, ref uint numBytesWritten)
        {
            return Write(dataBuffer, (uint)numBytesToWrite, ref numBytesWritten);
        }

        public FT_STATUS Write(byte[] dataBuffer, uint numBytesToWrite, ref uint numBytesWritten)
        {
            numBytesWritten = 0;
            if (device == null) return FT_STATUS.FT_INVALID_HANDLE;
            // Each byte goes straight to the simulated device, so any answer is already queued
            // when Write returns.
            for (int i = 0; i < numBytesToWrite; i++) device.Take(dataBuffer[i]);
            numBytesWritten = numBytesToWrite;
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS Write(string dataBuffer, uint numBytesToWrite, ref uint numBytesWritten)
        {
            return Write(Encoding.ASCII.GetBytes(dataBuffer), numBytesToWrite, ref numBytesWritten);
        }

        /// <summary>Hands back what the device has queued, up to the count asked.</summary>
        public FT_STATUS Read(byte[] dataBuffer, uint numBytesToRead, ref uint numBytesRead)
        {
            // Returns at once with whatever is queued, possibly fewer bytes than asked, while the
            // library's Read waits up to the read timeout for the full count.
            numBytesRead = 0;
            if (device == null) return FT_STATUS.FT_INVALID_HANDLE;
            while (numBytesRead < numBytesToRead && device.Rx.Count > 0)
                dataBuffer[numBytesRead++] = device.Rx.Dequeue();
            return FT_STATUS.FT_OK;
        }

        public FT_STATUS Read(out string dataBuffer, uint numBytesToRead, ref uint numBytesRead)
        {
            byte[] buffer = new byte[numBytesToRead];
            FT_STATUS result = Read(buffer, numBytesToRead, ref numBytesRead);
            dataBuffer = Encoding.ASCII.GetString(buffer, 0, (int)numBytesRead);
            return result;
        }
    }

    /// <summary>One USB device of a simulated camera: the camera itself, or its JTAG port.</summary>
    internal class SimulatedDevice
    {
        public string Serial;
        public uint ID;
        public string Description;
        public bool Mpsse;
        public readonly Queue<byte> Rx = new Queue<byte>();
        private readonly List<byte> pending = new List<byte>();
        private readonly Func<List<byte>, int> handle;

        public SimulatedDevice(string serial, uint id, string description, Func<List<byte>, int> handle)
        {
            Serial = serial;
            ID = id;
            Description = description;
            this.handle = handle;
        }

        public void Reset()
        {
            Rx.Clear();
            pending.Clear();
        }

        /// <summary>Collects the bytes written until they make a whole command, then runs it.</summary>
        public void Take(byte b)
        {
            pending.Add(b);
            int used;
            while (pending.Count > 0 && (used = handle(pending)) > 0)
                pending.RemoveRange(0, used);
        }

        public void Answer(params byte[] bytes)
        {
            foreach (byte b in bytes) Rx.Enqueue(b);
        }
    }

    /// <summary>
    /// The camera end of the link: bootloader, information block, settings memory, Intel HEX
    /// records, feature packets, and for the 600 series the FPGA version and the JTAG port.
    /// </summary>
    public class SimulatedCamera
    {
        public readonly string Model;
        public readonly string Serial;
        public bool InBootloader;
        /// <summary>How often the camera has left its bootloader ("X").</summary>
        public int Restarts;
        public readonly byte[] Eeprom = new byte[0x400];
        public readonly List<ulong> Features = new List<ulong>();
        /// <summary>The sum of the code bytes (upper address 0) of the last load that ended in K.</summary>
        public uint CodeChecksum;
        internal readonly List<SimulatedDevice> Devices = new List<SimulatedDevice>();
        private SimulatedDevice port;
        private ushort ulba;
        private bool recordFailed;
        private uint codeSum;

        public SimulatedCamera(string model, string serial)
        {
            Model = model;
            Serial = serial;
            for (int i = 0; i < Eeprom.Length; i++) Eeprom[i] = 0xFF;
            if (model.StartsWith("6"))
            {
                Devices.Add(port = new SimulatedDevice(serial + "A", 0x0403EB49, "Camera " + model + " A", camera));
                Devices.Add(new SimulatedDevice(serial + "B", 0x0403EB49, "Camera " + model + " B", jtag));
            }
            else
                Devices.Add(port = new SimulatedDevice(serial, 0x0403EB48, "Camera " + model, camera));
        }

        private static byte[] ascii(string s) { return Encoding.ASCII.GetBytes(s); }

        /// <summary>Runs the command at the start of the bytes written; returns its length, or 0 while it is incomplete.</summary>
        private int camera(List<byte> p)
        {
            switch (p[0])
            {
                case 0x21:
                    if (p.Count < 2) return 0;
                    InBootloader = true;
                    port.Answer(0x21, 0x00, 0x00);
                    return 2;
                case 0x72:
                    if (p.Count < 2 || p.Count < 2 + p[1]) return 0;
                    if (p[1] == 8) Features.Add(BitConverter.ToUInt64(p.GetRange(2, 8).ToArray(), 0));
                    port.Answer(0x72, 0x00);
                    return 2 + p[1];
                case (byte)'I':
                    port.Answer(ascii(string.Format("B-LOADER 1.0{0,-8}20240115{1,-8}PCB-3.00{2,-8}{3:X8}{3:X8}",
                        Model, Serial, Model.StartsWith("6") ? "06.02.11" : "05.04.02", CodeChecksum)));
                    return 1;
                case (byte)'Z':
                    StringBuilder sb = new StringBuilder();
                    foreach (byte b in Eeprom) sb.AppendFormat("{0:X2} ", b);
                    port.Answer(ascii(sb.Append("\r\n").ToString()));
                    return 1;
                case (byte)'X':
                    InBootloader = false;
                    Restarts++;
                    return 1;
                case (byte)'V':
                    if (Model.StartsWith("6")) port.Answer(ascii("FP-1.07"));
                    return 1;
                case (byte)':':
                    int end = p.IndexOf((byte)'\n');
                    if (end < 0) return 0;
                    if (InBootloader) record(Encoding.ASCII.GetString(p.ToArray(), 1, end - 1).Trim());
                    return end + 1;
                default:
                    return 1;
            }
        }

        /// <summary>One Intel HEX record, without its colon.</summary>
        private void record(string hex)
        {
            byte[] r;
            try
            {
                r = new byte[hex.Length / 2];
                for (int i = 0; i < r.Length; i++) r[i] = Convert.ToByte(hex.Substring(i * 2, 2), 16);
            }
            catch (FormatException)
            {
                recordFailed = true;
                return;
            }
            byte sum = 0;
            foreach (byte b in r) sum += b;
            if (r.Length < 5 || r.Length != r[0] + 5 || sum != 0)
            {
                recordFailed = true;
                return;
            }
            int offset = (r[1] << 8) + r[2];
            switch (r[3])
            {
                case 0x00:
                    for (int i = 0; i < r[0]; i++)
                    {
                        if (ulba == 0x00F0 && offset + i < Eeprom.Length) Eeprom[offset + i] = r[4 + i];
                        if (ulba == 0x0000) codeSum += r[4 + i];
                    }
                    break;
                case 0x01:
                    port.Answer((byte)(recordFailed ? 'N' : 'K'));
                    if (!recordFailed && codeSum != 0) CodeChecksum = codeSum;
                    recordFailed = false;
                    codeSum = 0;
                    break;
                case 0x04:
                    ulba = (ushort)((r[4] << 8) + r[5]);
                    break;
            }
        }

        /// <summary>The MPSSE commands FTDIJTAGPort sends, on a chain that loops TDI back to TDO.</summary>
        private int jtag(List<byte> p)
        {
            SimulatedDevice d = Devices[1];
            if (!d.Mpsse) return p.Count;
            byte cmd = p[0];
            switch (cmd)
            {
                case 0xAA:
                    d.Answer(0xFA, 0xAA);
                    return 1;
                case 0x19:
                case 0x39:
                    if (p.Count < 3) return 0;
                    int n = p[1] + (p[2] << 8) + 1;
                    if (p.Count < 3 + n) return 0;
                    if (cmd == 0x39) d.Answer(p.GetRange(3, n).ToArray());
                    return 3 + n;
                case 0x1B:
                case 0x3B:
                case 0x4B:
                case 0x6B:
                case 0x80:
                case 0x82:
                case 0x86:
                case 0x8F:
                    if (p.Count < 3) return 0;
                    int bits = p[1] + 1;
                    if (cmd == 0x3B) d.Answer((byte)((p[2] & ((1 << bits) - 1)) << (8 - bits)));
                    if (cmd == 0x6B) d.Answer((byte)(p[2] & 0x80));
                    return 3;
                case 0x8E:
                    return p.Count < 2 ? 0 : 2;
                default:
                    return 1;
            }
        }
    }
}
