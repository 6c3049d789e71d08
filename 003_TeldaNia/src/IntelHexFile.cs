namespace TeldaNia
{
	using System;
	using System.Collections.Generic;
	using System.Diagnostics;
	using System.IO;
	using System.Security;
	using System.Text;
	using System.Xml;

/// <summary>
/// Intel HEX file class. Translates our XML-wrapped files with specified
/// low-level memory loading and checksums. Provides checksum functions.
/// </summary>
	public class IntelHexFile {
		/// <summary>Code area checksum start address</summary>
		private	const ushort CODEOFFSET = 0x0000;
		/// <summary>User ID area checksum start address</summary>
		private const ushort USERIDOFFSET = 0x0020;
		/// <summary>Configuration area checksum start address</summary>
		private const ushort CONFIGOFFSET = 0x0030;
        /// <summary>location of checksum data</summary>
        internal const ushort CHECKSUMOFFSET = 0x00E0;
        /// <summary>Location of EEprom data</summary>
        internal const ushort EEPROMOFFSET = 0x00F0;
        /// <summary>A container for the hex record(s)</summary>
       	private List<IntelHexRecord> hexRecords;
        /// <summary>Descriptive title</summary>
		private string title;
        /// <summary>Version</summary>
		private string version;
        /// <summary>Master checksum</summary>
		private	string masterChecksum;
        /// <summary>Target Camera model</summary>
		private	string targetModel;
        /// <summary>Target Hardware version</summary>
		private	string targetHWVersion;
			
			/// <summary>
			/// Constructor
			/// </summary>
		public IntelHexFile() {
			this.hexRecords = new List<IntelHexRecord>();
		}
			
		/// <summary>
		/// Create hex file from Firmware
		/// </summary>
		/// <param name="fw"></param>
		/// <returns></returns>
		public static IntelHexFile FromFirmware(ref FirmwareSet.Firmware fw)
		{
			// Header fields are copied as given; only the record lines of fw.Hex are parsed.
			IntelHexFile hf = new IntelHexFile();
				
			hf.Title = fw.Title;
			hf.Version = fw.Version;
			hf.masterChecksum = fw.Checksum;
			hf.targetModel = fw.TargetModel;
			hf.targetHWVersion = fw.TargetHWVersion;
				
			IntelHexRecord rec;
			// Lines keep any trailing '\r', which parsing ignores because it reads fixed positions
			// only. Blank or non-record lines come out invalid and are dropped.
			string[] lines = fw.Hex.Split('\n');
			foreach (string line in lines) {
				rec = new IntelHexRecord(line);
				if (rec.IsValid) {
					hf.hexRecords.Add(rec);
				}
			}
			return hf;
		}

        public static IntelHexFile FromString(string hexfile)
        {
            // Two readers over the same text, because the XML pass and the record pass each read
            // it from the start.
            return FromReader(new StringReader(hexfile), new StringReader(hexfile));
        }

		/// <summary>
		/// Create an IntelHexFile object from the given file. 
		/// this supports seperate XML and hex file.
		/// </summary>
		/// <param name="hexfile">The file path name</param>
		/// <returns>The parsed file</returns>
		public static IntelHexFile FromFile(string hexfile)
		{
			return FromReader(
				new StreamReader(hexfile, Encoding.ASCII), 
				new StreamReader(hexfile, Encoding.ASCII));
		}

        /// <summary>
        /// Create an IntelHexFile object from the given readers. 
		/// this supports seperate XML and hex file.
        /// </summary>
        /// <param name="xmltr">Reader for the XML header</param>
        /// <param name="tr">Reader for the hex records</param>
        /// <returns>The parsed file</returns>
        private static IntelHexFile FromReader(TextReader xmltr, TextReader tr)
        {
			// These defaults stay in place when the header is absent or cannot be parsed.
			IntelHexFile hf = new IntelHexFile();
			hf.title = string.Empty;
			hf.version = string.Empty;
			hf.masterChecksum = "0000000000000000";
			hf.targetModel = string.Empty;
			hf.targetHWVersion = string.Empty;

// First get the XML header data, if there is some
			try {
				using (XmlTextReader xtr = new XmlTextReader(xmltr)) {
					// No external entities or DTDs are fetched while reading the header.
					xtr.XmlResolver = null;
					string currTag = "";

					while (xtr.Read()) {
						switch (xtr.NodeType) {
							case XmlNodeType.Element: // Element
								// Text is assigned to the most recent element name, so text inside
								// Hex or any unknown tag is ignored.
								currTag = xtr.Name;
								break;

							case XmlNodeType.Text: // Display the text in each element.
								string currText = xtr.Value;
								switch (currTag) {
									case "Title":
										hf.title = currText;
										break;
									case "Version":
										hf.version = currText;
										break;
									case "Checksum":
										hf.masterChecksum = currText;
										try {
											// Normalised to 16 upper-case hex digits, e.g. "1a2b"
											// becomes "0000000000001A2B". Any unparsable value
											// falls back to all zeros.
											hf.masterChecksum = ulong.Parse(currText,
												System.Globalization.NumberStyles.HexNumber).ToString("X16");
										}
										catch (Exception) {
											hf.masterChecksum = "0000000000000000";
										}
										break;
									case "TargetModel":
										hf.targetModel = currText;
										break;
									case "TargetHWVersion":
										hf.targetHWVersion = currText;
										break;
								}
								break;

							case XmlNodeType.Comment: // Skip XML comments
								break;
						}
					}
				}
			}
			catch (Exception) {
			}

			// Now read the hex records
			using (TextReader rdr = tr) {
				string dataLine;
                ushort ulba = 0;

				// Every line of the whole text is tried, XML lines included. Those lines do not
				// start with ':' and come out invalid.
				while ((dataLine = tr.ReadLine()) != null) {
					IntelHexRecord rec = new IntelHexRecord(dataLine);
					if (rec.IsValid) {
                        if (rec.Type == IntelHexRecord.RecordType.ExtendedLinearAddress)
                        {
                            // The upper address must be updated before the filter below, so the
                            // filter judges this record by its own value.
                            ulba = rec.Ulba;
                        }

						if (rec.Type == IntelHexRecord.RecordType.EndOfFile) {
							hf.hexRecords.Add(rec);
						}
						else {
                            if ((rec.Type == IntelHexRecord.RecordType.Data) || (rec.Type == IntelHexRecord.RecordType.ExtendedLinearAddress)) 
                            {
                                // Only segments 0x0000, 0x00E0 and 0x00F0 are kept. Data under any
                                // other upper address is dropped, along with the address record
                                // that selected it.
                                if((ulba == 0) ||                                // Code
                                    (ulba == (CHECKSUMOFFSET & ~0xF)) ||        // Checksum
                                    (ulba == (EEPROMOFFSET & ~0xF)))            // EEPROM
                                {
                                	// A 4 byte data record at address 0 is
                                	// moved to offset 4
                                	if ((ulba == 0) && // Upper address is 0
                                        (rec.Offset == 0) &&   // Address Low is 0x0000
										(rec.Length == 4) &&   // Contains 4 bytes
                                        (rec.Type == IntelHexRecord.RecordType.Data))  // Type is Data
									{
                                    	// The four bytes then start at 0x0004, inside the range
                                    	// summed by encryptChecksum.
                                    	rec.Offset = 0x0004;
									}
                                    hf.hexRecords.Add(rec);
                                }
                            }
						}
					}
				}
				tr.Close();
			}

			return hf;
		}

		/// <summary>
		///  Calculate the checksum between the specified virtual addresses.
		///  The checksum is a 32 bit sum of all bytes, overflows discarded.
		/// </summary>
		/// <param name="startaddr">The first virtual address to include. (required)</param>
		/// <param name="endaddr">The last virtual address to include. (required)</param>
		/// <returns></returns>
		public long CheckSum(long startaddr, long endaddr) {

			// Data records that come before any extended address record are taken as segment 0.
			ushort ulba = 0;
			uint addr = 0;
			uint checkSum = 0x00000000;

			uint uStartaddr = (uint)startaddr;
			uint uEndaddr = (uint)endaddr;
			

			foreach (IntelHexRecord r in hexRecords) {
				switch (r.Type) {
					case IntelHexRecord.RecordType.Data:
						// Full address = segment * 65536 + offset, e.g. ulba 0x00E0 at offset
						// 0x0010 gives 0x00E00010.
						addr = (uint)((ulba << 16) + r.Offset);
						foreach (byte b in r.Data) {
							if ((addr >= uStartaddr) && (addr <= uEndaddr)) {
								// This sum is a uint, so it wraps modulo 2^32. Only bytes whose
								// address falls inside the inclusive range count.
								checkSum += b;
							}
							addr++;
						}
						break;
					// Records are walked in list order, so each data record uses the last address
					// record before it.
					case IntelHexRecord.RecordType.ExtendedLinearAddress:
						ulba = r.Ulba;
						break;
				}
			}

			return checkSum;
		}

		/// <summary>
		/// Title property
		/// </summary>
		public string Title {
			set {
				title = value;
			}
			get {
				return title;
			}
		}
		/// <summary>
		/// Version property
		/// </summary>
		public string Version {
			set {
				version = value;
			}
			get {
				return version;
			}
		}
		/// <summary>
		/// Target device model property
		/// </summary>
		public string TargetModel {
            set
            {
            	targetModel = value;
            }
        	get {
                return targetModel;
            }
		}			
		/// <summary>
		/// Target device hardware version property
		/// </summary>
		public string TargetHWVersion {
            set
            {
            	targetHWVersion = value;
			}
			get {
                return targetHWVersion;
            }
		}			
		/// <summary>
		/// Master Checksum Property
		/// </summary>
		public string MasterChecksum {
			get {
                return masterChecksum;
            }
		}		
		/// <summary>
		/// Hex records
		/// </summary>
		public List<IntelHexRecord> HexRecords {
			get {
                return hexRecords;
            }
		}
		/// <summary>
		/// Encrypt the checksum and update the value used by ToFile.
		/// </summary>
		/// <param name="keyString"></param>
        public void encryptChecksum(string keyString)
		{			
			uint[] code = new uint[2];
			uint[] key;
			Crypto crypto = new Crypto();

		// Calculate the firmware image checksum
			code[0] = (uint)CheckSum(0x0004, 0xFFFF);
			// The high word is zero before encryption. The cipher works on both words, so both
			// make up the result.
			code[1] = 0;

		// Get the key
			key = crypto.FormatKey(keyString);

		// Encrypt the checksum with the correct key
			crypto.code(code, key);

		// Put it in the hex file structure.
			ulong cs = ((ulong)code[1] << 32) + code[0];
			// The high word code[1] forms the first 8 hex digits, and the low word the last 8.
			masterChecksum = String.Format("{0:X16}", cs);
		}

		/// <summary>
		/// Header property (accessor function)
		/// </summary>
		private string header {
			get {
				// Values are XML-escaped, so a '<' or '&' in a field reads back as written.
				return ("<Title>" + SecurityElement.Escape(title) + "</Title>\r\n" +
					"<Version>" + SecurityElement.Escape(version) + "</Version>\r\n" +
					"<Checksum>" + MasterChecksum + "</Checksum>\r\n" +
					"<TargetModel>" + SecurityElement.Escape(targetModel) + "</TargetModel>\r\n" +
					"<TargetHWVersion>" + SecurityElement.Escape(targetHWVersion) + "</TargetHWVersion>\r\n");
			}
		}

        /// <summary>
        /// Write an ASCII hex file with the XML header
        /// </summary>
        /// <param name="pathname">The full path name of the file to create.</param>
        public void ToFile(string pathname) {
			StreamWriter outputStream = null;
			try {
				outputStream = new StreamWriter(pathname);
				outputStream.Write("<Firmware>\r\n");
				outputStream.Write(header);
				outputStream.Write("<Hex>\r\n");
				for (int irec = 0; irec < hexRecords.Count; irec++) {
					// Each record is written through ToString.
					outputStream.WriteLine(hexRecords[irec]);
				}
				outputStream.Write("</Hex>\r\n");
				outputStream.Write("</Firmware>\r\n");
				outputStream.Close();
			}
			catch (Exception) {
				// A write error is logged and goes on to the caller; the file is closed below.
				Trace.WriteLine("IntelHexFile.ToFile eception Thrown.");
				throw;
			}
			finally {
				if (outputStream != null) outputStream.Close();
			}
        }

		/// <summary>
		/// Create an IntelHexFile object from the given file.
		/// </summary>
		/// <param name="pathName">The file path name of the binary EEPROM image</param>
		/// <returns>The IntelHexFile object containing the equivalent of the input file.</returns>
		public static IntelHexFile FromEepromBinFile(string pathName )
		{
			IntelHexFile hexFile = new IntelHexFile();
			
			hexFile.Title = "EEPROM";
			hexFile.Version = "1";
			hexFile.masterChecksum = "";
			hexFile.targetModel = "";
			hexFile.targetHWVersion = "";
			
			hexFile.hexRecords = new List<IntelHexRecord>();
			
			// add the extended linear address record
			IntelHexRecord rec = IntelHexRecord.NewExtLinearAddressRecord(EEPROMOFFSET);
			// Every record below is placed under upper address 0x00F0, one of the segments that
			// FromReader keeps.
			if (rec.IsValid) {
				hexFile.hexRecords.Add(rec);
			}

			// Add data records, each with up to 16 bytes of data
			try
			{
				byte[] eebuf = System.IO.File.ReadAllBytes(pathName);
				int bytesLeft = eebuf.Length;
				List<byte> tmpList = new List<byte>(eebuf);
				ushort addr = 0;
				// Chunks are 16 bytes and the last one is shorter, e.g. 40 bytes give records at
				// 0x0000, 0x0010 and 0x0020 holding 16, 16 and 8 bytes. An empty file gives no
				// data records.
				while (bytesLeft > 0)
				{
					int nbytes = (bytesLeft > 16)?16:bytesLeft;
					rec = IntelHexRecord.NewDataRecord(addr, tmpList.GetRange(addr, nbytes));
					if (rec.IsValid)
					{
						hexFile.hexRecords.Add(rec);
					}
					addr += (ushort)nbytes;
					bytesLeft -= nbytes;
				}
			}
			catch (Exception ex)
			{
				// After a read error, the result still holds the address record and the
				// end-of-file record.
				Trace.WriteLine(ex.Message);
			}
			
			// Add the End of File record
			rec = IntelHexRecord.EndOfFileRecord();
			if (rec.IsValid) {
				hexFile.hexRecords.Add(rec);
			}
			
			return hexFile;
		}
		
		/// <summary>
		/// Create an IntelHexFile object from the given bytes.
		/// </summary>
		/// <param name="eeData">required, The current array of bytes from the EEPROM.</param>
		/// <returns>The IntelHexFile object containing the equivalent of the input bytes.</returns>
		public static IntelHexFile FromEepromByteArray( ref byte[] eeData )
		{
			IntelHexFile hexFile = new IntelHexFile();
			
			hexFile.Title = "EEPROM";
			hexFile.Version = "1";
			hexFile.masterChecksum = "";
			hexFile.targetModel = "";
			hexFile.targetHWVersion = "";

			hexFile.hexRecords = new List<IntelHexRecord>();

			// add the extended linear address record
			IntelHexRecord rec = IntelHexRecord.NewExtLinearAddressRecord(EEPROMOFFSET);
			if (rec.IsValid) {
				hexFile.hexRecords.Add(rec);
			}

			// Add data records, each with up to 16 bytes of data
			try
			{
				int bytesLeft = eeData.Length;
				List<byte> tmpList = new List<byte>(eeData);
				ushort addr = 0;
				while (bytesLeft > 0)
				{
					int nbytes = (bytesLeft > 16)?16:bytesLeft;
					// Same chunking as FromEepromBinFile: 16 bytes per record, offsets counted
					// from 0 within segment 0x00F0.
					rec = IntelHexRecord.NewDataRecord(addr, tmpList.GetRange(addr, nbytes));
					if (rec.IsValid)
					{
						hexFile.hexRecords.Add(rec);
					}
					addr += (ushort)nbytes;
					bytesLeft -= nbytes;
				}
			}
			catch (Exception ex)
			{
				Trace.WriteLine(ex.Message);
			}
			
			// Add the End of File record
			rec = IntelHexRecord.EndOfFileRecord();
			if (rec.IsValid) {
				hexFile.hexRecords.Add(rec);
			}
			
			return hexFile;
		}
	}
}
