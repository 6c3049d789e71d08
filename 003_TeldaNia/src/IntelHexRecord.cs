namespace TeldaNia
{
	using System;
	using System.Collections.Generic;

/// <summary>
/// Class that handles data related to a hex file data line.
/// </summary>
	public class IntelHexRecord {
		/// <summary>Hex file record types</summary>
		public enum RecordType : byte { 
			/// <summary>
			/// Values 0 to 5 match the standard Intel HEX record type codes.
			/// </summary>
			Data=0, EndOfFile, ExtendSegmentAddress, StartSegmentAddress, ExtendedLinearAddress, StartLinearAddress };
			
		
		/// <summary>Holds the record type</summary>
		private RecordType type;
		/// <summary>Holds the record offset</summary>
		private ushort offset;
        /// <summary>Holds the record ULBA</summary>
        private ushort ulba;
        /// <summary>Holds the record data</summary>
        private List<byte> data;
        /// <summary>Holds the record checksum</summary>
        private byte lrc;
        /// <summary>Holds the IsValid property</summary>
        private bool isValid;
		
        /// <summary>
        /// Constructor. Need to access the properties to set data.
        /// </summary>
        public IntelHexRecord() {
        }

        /// <summary>
        /// Constructor which includes the call to FromString;
        /// </summary>
        /// <param name="hex"></param>
        public IntelHexRecord(string hex) : this() {
            // A line that fails to parse gives a record with IsValid false and no exception.
            FromString(hex);
        }

		/// <summary>
		/// Creates a new Data Record
		/// </summary>
		/// <param name="offset"></param>
		/// <param name="data"></param>
		/// <returns></returns>
		public static IntelHexRecord NewDataRecord(ushort offset, List<byte> data) {
			IntelHexRecord newHexRec = new IntelHexRecord();
			newHexRec.Type = RecordType.Data;
			newHexRec.Offset = offset;
			newHexRec.ulba = 0;
			// The caller's list is stored as the record's data.
			newHexRec.Data = data;
			newHexRec.isValid = true;
			return newHexRec;
		}

		/// <summary>
		/// Creates an end of file record
		/// </summary>
		/// <returns></returns>
		public static IntelHexRecord EndOfFileRecord() {
			IntelHexRecord newHexRec = new IntelHexRecord();
			newHexRec.Type = RecordType.EndOfFile;
			newHexRec.Offset = 0;
			newHexRec.ulba = 0;
			newHexRec.Data = new List<byte>();
			newHexRec.isValid = true;
			return newHexRec;
		}

		/// <summary>
		/// Creates a new Extended Linear Address record
		/// </summary>
		/// <param name="ulba"></param>
		/// <returns></returns>
		public static IntelHexRecord NewExtLinearAddressRecord(ushort ulba) {
			IntelHexRecord newHexRec = new IntelHexRecord();
			newHexRec.Type = RecordType.ExtendedLinearAddress;
			newHexRec.Offset = 0;
			newHexRec.ulba = ulba;
			newHexRec.Data = new List<byte>();
			newHexRec.isValid = true;
			return newHexRec;
		}

        /// <summary>
        /// Parse an input string to fill the fields of this class
        /// </summary>
        /// <param name="hex">A line of text from the ASCII intel hex file</param>
        /// <returns>True if hex string was valid.</returns>
        private bool FromString(string hex) {
			// State is reset first, so a failed parse leaves empty data and IsValid false.
			data = new List<byte>();
			isValid = false;
			lrc = 0;
			try {
                if ((hex == "") || (hex == null)) {
                    return isValid;
                }

				// Make sure it's properly shaped
				if (hex.Substring(0,1) != ":") {
					return isValid;
				}
				
				// Get record length
				byte len = byte.Parse(hex.Substring(1,2), System.Globalization.NumberStyles.HexNumber);
				// lrc adds up every byte of the line modulo 256, the checksum byte included.
				lrc += len;
				
				// Get offset
				offset = ushort.Parse(hex.Substring(3,4), System.Globalization.NumberStyles.HexNumber);
				lrc += (byte)(offset & 0xFF);
				lrc += (byte)(offset >> 8);
				
				// Get record type 
				type = (RecordType)byte.Parse(hex.Substring(7,2), System.Globalization.NumberStyles.HexNumber);
				lrc += (byte)type;
				
				if ((type == RecordType.ExtendedLinearAddress) && (len == 2)) {
					// The upper address comes from the first two data bytes, and only when the
					// record holds exactly two. The same bytes still go into data below.
					ulba = ushort.Parse(hex.Substring(9,4), System.Globalization.NumberStyles.HexNumber);
				}

				// Get data
                if (len > 0)
                {
                    for (int i = 0; i < len; i++)
                    {
                        // A line shorter than its length field says makes Substring throw, and the
                        // record is marked invalid.
                        byte dbyte = byte.Parse(hex.Substring((i * 2) + 9, 2), System.Globalization.NumberStyles.HexNumber);
                        data.Add(dbyte);
                        lrc += dbyte;
                    }
                }
				// get checksum
				lrc += byte.Parse(hex.Substring((len * 2) + 9, 2), System.Globalization.NumberStyles.HexNumber);

				// A correct record sums to zero, e.g. ":0400000001020304F2": 04+01+02+03+04+F2 =
				// 0x100, which is 0 modulo 256.
				if (lrc == 0) isValid = true;
			}
			catch (Exception) {
				isValid = false;
			}
			return isValid;
		}

        /// <summary>
        /// ToString method. Produces a string from the current instance properties
        /// </summary>
        /// <returns>One ASCII Intel HEX Format Record</returns>
        public override string ToString()
        {
			byte len;
            string hex;
			switch (type)
            {
				case RecordType.Data:
					len = this.Length;
					// lrc is rebuilt from the current fields, so later changes to Offset or Data
					// give a matching checksum.
					lrc = 0;
					hex = ":";
				
					hex += String.Format("{0:X2}", len);
					lrc += len;
				
					hex += String.Format("{0:X4}", offset);
					lrc += (byte)(offset & 0xFF);
					lrc += (byte)((offset & 0xFF00) >> 8);
				
					hex += String.Format("{0:X2}", (byte)type);
					lrc += (byte)type;
				
					for (int i = 0; i < len; i++)
					{
						hex += String.Format("{0:X2}", data[i]);
						lrc += data[i];
					}
	                // This is the two's complement, so all bytes plus the checksum sum to zero
	                // modulo 256. A byte sum of 0x0E gives 0xF2, and a sum of 0 gives 0x100, which
	                // the cast brings back to 0.
	                lrc = (byte)((0xFF ^ lrc) + 1);
					hex += String.Format("{0:X2}", lrc);
					break;

				case RecordType.EndOfFile:
					// Fixed end-of-file line. Offset and data are not written.
					hex = ":00000001FF";
					break;
				
				case RecordType.ExtendedLinearAddress:
					len = 2;
					lrc = 0;
					hex = ":";

					hex += String.Format("{0:X2}", len);
					lrc += len;
				
					// The offset field is written as stored. The address records built here always
					// have offset 0.
					hex += String.Format("{0:X4}", offset);
					lrc += (byte)(offset & 0xFF);
					lrc += (byte)(offset >> 8);
				
					hex += String.Format("{0:X2}", (byte)type);
					lrc += (byte)type;

					// The upper address is written big-endian as the two data bytes.
					hex += String.Format("{0:X4}", ulba);
					lrc += (byte)(ulba & 0xFF);
					lrc += (byte)((ulba >> 8) & 0xFF);
					
	                lrc = (byte)((0xFF ^ lrc) + 1);
					hex += String.Format("{0:X2}", lrc);
					break;
				default:
					// Any other record type is written as read: length, offset, type, data, checksum.
					goto case RecordType.Data;
			}

            return hex;
        }

        /// <summary>
        /// Length property
        /// </summary>
        public byte Length
        {
            get
            {
                if (data != null)
                    return (byte)data.Count;
                else
                    return 0;
            }
        }

        /// <summary>
        /// Offset property
        /// </summary>
        public ushort Offset
        {
            set
            {
                offset = value;
            }
            get
            {
                return (offset);
            }
        }

        /// <summary>
        /// ULBA property
        /// </summary>
        public ushort Ulba
        {
            set
            {
                ulba = value;
            }
            get
            {
                return (ulba);
            }
        }

        /// <summary>
        /// Type property
        /// </summary>
        public RecordType Type
        {
            set
            {
                type = value;
            }
            get
            {
                return (type);
            }
        }

        /// <summary>
        /// Data (Array) property
        /// </summary>
        public List<byte> Data
        {
            set
            {
                data = value;
            }
            get
            {
                return (data);
            }
        }

        /// <summary>
        /// IsValid property
        /// </summary>
        public bool IsValid
        {
            get
            {
                return (isValid);
            }
        }

		/// <summary>
		/// Calculate the checksum
		/// </summary>
		public byte CheckSum {
			get {
                string theRec = this.ToString();
                // Reads the last two characters of ToString, so the value matches what would be
                // written.
                return byte.Parse(theRec.Substring(theRec.Length - 2, 2), System.Globalization.NumberStyles.HexNumber);
            }
		}		
	}
}
