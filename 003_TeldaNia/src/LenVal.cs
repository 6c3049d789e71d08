namespace TeldaNia
{
    /// <summary>
    /// This class is the JTAG equivalent to a ulong. 
    /// Does not verify lengths everywhere so could possibly cause errors.
    /// </summary>
    internal class LenVal
    {
        public System.Collections.Generic.List<byte> Val;

        /// <summary>
        /// Instantiate LenVal.
        /// </summary>
        public LenVal()
        {
            // MAX_LEN only sets the starting capacity; the list starts empty and grows past 7000
            // if more bytes are added.
            Val = new System.Collections.Generic.List<byte>(MAX_LEN);
        }

        /// <summary>
        /// Get length of LenVal's char array.
        /// </summary>
        public short Len { get { return (short)Val.Count; } }

        /// <summary>
        /// Get long value of LenVal.
        /// </summary>
        /// <param name="plvValue"></param>
        /// <returns></returns>
        public static long value(LenVal plvValue)
        {
            // Val[0] is the most significant byte, so bytes {0x12, 0x34} give 0x1234. Beyond 8
            // bytes the earliest bytes are shifted out of the long.
            long lVal = 0;
            for (int nIdx = 0; nIdx < plvValue.Len; nIdx++)
            {
                lVal <<= 8;
                lVal |= plvValue.Val[nIdx];
            }
            return lVal;
        }

        /// <summary>
        /// Init LenVal with a byte.
        /// </summary>
        /// <param name="plv"></param>
        /// <param name="lValue"></param>
        public void InitLenVal(LenVal plv, long lValue)
        {
            plv.Val.Clear();
            // Only the low byte of lValue is kept, so 0x1FF stores the single byte 0xFF. This acts
            // on plv, not on the instance it is called through.
            plv.Val.Add((byte)lValue);
        }

        /// <summary>
        /// Ensures LenVal's bytes are equal.
        /// </summary>
        /// <param name="plvTdoExpected"></param>
        /// <param name="plvTdoCaptured"></param>
        /// <param name="plvTdoMask"></param>
        /// <returns></returns>
        public static bool EqualLenVal(LenVal plvTdoExpected, LenVal plvTdoCaptured, LenVal plvTdoMask)
        {
            bool fEqual = true;
            // Length comes from the expected value only; captured and mask must have at least that
            // many bytes or indexing throws.
            int nIdx = plvTdoExpected.Len;

            // Walks from the last byte to the first and stops at the first mismatch.
            while (fEqual && (nIdx-- > 0))
            {
                // first do the masking operation if one is given
                byte bTExp = plvTdoExpected.Val[nIdx];
                byte bTCap = plvTdoCaptured.Val[nIdx];

                // A null mask compares every bit; otherwise only bits set in the mask take part.
                if (plvTdoMask != null)
                {
                    byte bTMask = plvTdoMask.Val[nIdx];

                    bTExp &= bTMask;
                    bTCap &= bTMask;
                }

                if (bTExp != bTCap)
                    fEqual = false;
            }

            return fEqual;
        }

        /// <summary>
        /// Add LenVals together.
        /// </summary>
        /// <param name="plvResVal"></param>
        /// <param name="plvVal1"></param>
        /// <param name="plvVal2"></param>
        public static void addVal(ref LenVal plvResVal, LenVal plvVal1, LenVal plvVal2)
        {
            // The result refers to the same object as plvVal1, so plvVal1 is overwritten with the
            // sum.
            plvResVal = plvVal1;

            ushort bOverflow = 0;
            ushort bSum;
            int nIdx = plvVal1.Len;

            // Adds from the last (least significant) byte upward, carrying into the next. 0xFF +
            // 0x01 gives byte 0x00 with carry 1; a carry out of byte 0 is dropped.
            while (nIdx-- > 0)
            {
                byte bOp1 = plvVal1.Val[nIdx];
                byte bOp2 = plvVal2.Val[nIdx];
                bSum = (ushort)(bOp1 + bOp2 + bOverflow);

                bOverflow = (ushort)((bSum > 255) ? 1 : 0);
                plvResVal.Val[nIdx] = (byte)bSum;
            }
        }

        /// <summary>
        /// Retrieve a bit in a LenVal.
        /// </summary>
        /// <param name="plv"></param>
        /// <param name="iByte"></param>
        /// <param name="iBit"></param>
        /// <returns></returns>
        public static byte RetBit(LenVal plv, int iByte, int iBit)
        {
            // Bit 0 is the most significant bit of the byte, so iBit 0 reads mask 0x80 and iBit 7
            // reads 0x01.
            return (byte)((plv.Val[iByte] >> (7 - iBit)) & 0x01);
        }

        /// <summary>
        /// Set a bit in a LenVal.
        /// </summary>
        /// <param name="plv"></param>
        /// <param name="iByte"></param>
        /// <param name="iBit"></param>
        /// <param name="sVal"></param>
        public static void SetBit(LenVal plv, int iByte, int iBit, byte sVal)
        {
            byte bBit = (byte)((0x01) << (7 - iBit));
            byte bByte = (byte)(plv.Val[iByte] & ~bBit);

            // Any nonzero sVal sets the bit; zero clears it.
            if (sVal > 0)
                bByte |= bBit;

            plv.Val[iByte] = bByte;
        }

        public const int MAX_LEN = 7000;
    }
}
