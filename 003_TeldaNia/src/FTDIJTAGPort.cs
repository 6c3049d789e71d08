/*
 * Drives JTAG-style signals through an FTDI USB device by building short command byte sequences in
 * a shared output buffer and writing them with the FTD2XX library. Open finds the device by serial
 * number, configures it and checks for an expected reply before setting the clock. The other
 * methods assume Open succeeded, and Close ends the session. ShiftOnly divides a bit count between
 * ShiftIO_Bytes, ShiftIO_Bits and a final TMS command, then polls the receive queue and
 * reassembles the captured TDO bits into a LenVal. All methods share the buffers, the byte
 * counters and the last-status field, so calls must not overlap.
 */
using System;
using System.Collections.Generic;
using FTD2XX_NET;
using System.Threading;
using System.Diagnostics;

namespace TeldaNia
{
    class FTDIJTAGPort : JTAGPort
    {


        /// <summary>
        /// Sizes both scratch buffers. A single command plus its payload must fit in this many
        /// bytes.
        /// </summary>
        public const Int32 MAXBUFLEN = 65536;
        /// <summary>
        /// Created once in the constructor and reused by every call. It has no open handle until
        /// Open succeeds.
        /// </summary>
        private FTDI ftdiPort;
        /// <summary>
        /// Holds only the status of the most recent library call. Most methods overwrite it and
        /// never check it.
        /// </summary>
        private FTDI.FT_STATUS ftStatus;



        /// <summary>
        /// Scratch space for one outgoing command. Each method resets NumBytesToSend to 0 and fills
        /// it from index 0, so earlier contents do not matter except where a write length goes past
        /// what was filled.
        /// </summary>
        private byte[] pOutputBuffer;
        private byte[] pInputBuffer;
        /// <summary>
        /// These counters are shared across methods. Their values are only meaningful right after
        /// the call that set them.
        /// </summary>
        private UInt32 NumBytesToSend;
        private UInt32 NumBytesSent;
        private UInt32 NumBytesToRead;
        private UInt32 NumBytesRead;

        /// <summary>
        /// The constructor overwrites this with 1, so by the formula below the clock runs at
        /// 6/((1+1)*2) = 1.5 MHz.
        /// </summary>
        private UInt32 ClockDivisor = 4;  //* nominal clock rate of the FTDI chip is 6 MHz
        // ClockRate = 6MHz/((1+ClockDivisor)*2)


        private const byte CMDTMSWO = 0x4B;
        private const byte CMDTMSWR = 0x6B;
        private const byte CMDBITWO = 0x1B;
        private const byte CMDBITWR = 0x3B;
        private const byte CMDBYTEWO = 0x19;
        private const byte CMDBYTEWR = 0x39;
        private const byte CMDCLKSTART = 0x08;

        /// <summary>
        /// The buffers are allocated once here and the device is not touched. Open must run before
        /// any other method.
        /// </summary>
        public FTDIJTAGPort()
        {
            // constructor
            // dynamically allocate output buffer

            pOutputBuffer = new byte[MAXBUFLEN];
            pInputBuffer = new byte[MAXBUFLEN];
            NumBytesToSend = 0;
            NumBytesSent = 0;
            NumBytesToRead = 0;
            NumBytesRead = 0;
            ClockDivisor = 1;
            ftdiPort = new FTDI();
        }

        /// <summary>
        /// The finalizer does nothing, so the device is released only by an explicit Close.
        /// </summary>
        ~FTDIJTAGPort()
        {
            // destructor
        }


        /// <summary>
        /// Returns 1 on any open, configure or sync failure. Otherwise it returns the status of the
        /// final write cast to int.
        /// </summary>
        public int Open(string sID)
        {

            // Counts cycle-and-reopen attempts. The loop condition ntry <= 5 allows at most six
            // passes.
            int ntry = 0;

            System.Diagnostics.Trace.WriteLine("Opening FPGA JTAG Port");

            do
            {
                ftStatus = ftdiPort.OpenBySerialNumber(sID);


                // A failed first open on any pass returns at once, without cycling the port.
                if (ftStatus != FTDI.FT_STATUS.FT_OK)
                {
                    return 1;
                }


                // The device is reopened after the port is cycled, with a 2 s pause before the
                // second open. Only that second open decides whether the loop repeats.
                ftdiPort.CyclePort();

                System.Threading.Thread.Sleep(2000);

                ftStatus = ftdiPort.OpenBySerialNumber(sID);


                // If this fails, cycling the port didn't work. Try again.
                ntry++;

            }
            while ((ntry <= 5) && (ftStatus != FTDI.FT_STATUS.FT_OK));

            if (ftStatus != FTDI.FT_STATUS.FT_OK)
            {
                return 1;
            }
            //
            // Now that we have the device open, configure it
            // which resets the device
            //
            ftStatus |= ftdiPort.ResetDevice();
            // Statuses are OR-ed together so that any failing call leaves ftStatus non-zero. FT_OK
            // is zero, which makes the single check further down cover all of these calls.
            ftStatus |= ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);

            // empty rx buffer
            if ((ftStatus == FTDI.FT_STATUS.FT_OK) && (NumBytesToRead > 0))
            {
                // Drains bytes that were already queued so that the sync search below sees only
                // replies to this session.
                ftdiPort.Read(pInputBuffer, NumBytesToRead, ref NumBytesToRead);
            }

            ftStatus |= ftdiPort.InTransferSize(MAXBUFLEN);

            ftStatus |= ftdiPort.SetCharacters(0, false, 0, false);
            ftStatus |= ftdiPort.SetTimeouts(5000, 5000);
            ftStatus |= ftdiPort.SetLatency(1);  //* lower this value to make communication faster
            ftStatus |= ftdiPort.SetFlowControl(FTDI.FT_FLOW_CONTROL.FT_FLOW_RTS_CTS, 0, 0);
            // First resets the bit mode, then selects value 0x02, the MPSSE mode in the library's
            // bit-mode values. The command bytes written after this depend on that mode.
            ftStatus |= ftdiPort.SetBitMode(0, 0);
            ftStatus |= ftdiPort.SetBitMode(0, 0x02);

            if (ftStatus != FTDI.FT_STATUS.FT_OK)
            {
                ftdiPort.Close();
                return 1;
            }

            System.Threading.Thread.Sleep(50);

            //
            // sync
            //
            NumBytesToSend = 0;

            //* Sending this byte unsynchronizes the part
            pOutputBuffer[0] = 0xAA; //* unused but sent anyway
            // Two bytes are written. The second is whatever pOutputBuffer[1] currently holds.
            ftStatus = ftdiPort.Write(pOutputBuffer, 2, ref NumBytesSent);

            //* now need to see both the bad command and 0xAA response
            do
            {
                // Busy-polls with no timeout until at least one byte arrives or the status call
                // fails.
                ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);
            }
            while ((NumBytesToRead == 0) && (ftStatus == FTDI.FT_STATUS.FT_OK));

            int i;
            bool bSync = false;
            ftStatus = ftdiPort.Read(pInputBuffer, NumBytesToRead, ref NumBytesRead);
            // The NumBytesRead > 0 guard stops the unsigned NumBytesRead - 1 from wrapping to
            // UInt32.MaxValue when nothing was read. The search needs 0xFA immediately followed by
            // 0xAA.
            for (i = 0; (NumBytesRead > 0) && ((UInt32)i < (NumBytesRead - 1)); i++)
            {
                if ((pInputBuffer[i] == 0xFA) && (pInputBuffer[i + 1] == 0xAA))
                {
                    bSync = true;
                    break;
                }
            }
            if (!bSync)
            {
                ftdiPort.Close();
                return 1;
            }

            // now reset to 3 wires and clock

            NumBytesToSend = 0;
            // From here on the write statuses overwrite one another and are not checked. Only the
            // last write's status reaches the return value.
            pOutputBuffer[NumBytesToSend++] = 0x8A;
            pOutputBuffer[NumBytesToSend++] = 0x97;
            pOutputBuffer[NumBytesToSend++] = 0x8D;
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

            //* configure for TRST# on ADBUS4
            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x80;
            pOutputBuffer[NumBytesToSend++] = 0x08; //* Set .3 High 
            pOutputBuffer[NumBytesToSend++] = 0x1B; //* Initial bit 11011, TDI=1, TMS=1 TCK = 0
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x82;
            pOutputBuffer[NumBytesToSend++] = 0x00;
            pOutputBuffer[NumBytesToSend++] = 0x00;
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);


            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x86;
            // The 16-bit divisor is sent low byte first. With ClockDivisor = 1 the two bytes are
            // 0x01 and 0x00.
            pOutputBuffer[NumBytesToSend++] = (byte)(ClockDivisor & 0xff);
            pOutputBuffer[NumBytesToSend++] = (byte)((ClockDivisor >> 8) & 0xff);    //* Divisor
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x85; //* disable loopback
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);








            return (int)ftStatus; //* Everything is done we're configured.

        }






        /// <summary>
        /// Writes the same three bytes as Open's pin setup, except that the value byte is 0x3B
        /// instead of 0x1B. It holds that value for the Sleep(1) interval, then restores 0x1B.
        /// </summary>
        public void AssertReload()
        {

            Trace.WriteLine("AssertReload()");


            // Pulse TRST# on ACBUS4 
            // first leave it a 0
            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x80;
            pOutputBuffer[NumBytesToSend++] = 0x08; //* Set .3 High 
            pOutputBuffer[NumBytesToSend++] = 0x3B; //* Initial bit 11011, TDI=1, TMS=1 TCK = 0
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

            System.Threading.Thread.Sleep(1); //* assert reload pulse for 1 ms

            //now set it a 1
            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = 0x80;
            pOutputBuffer[NumBytesToSend++] = 0x08; //* Set .3 High 
            pOutputBuffer[NumBytesToSend++] = 0x1B; //* Initial bit 11011, TDI=1, TMS=1 TCK = 0
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
            NumBytesToSend = 0;

        }

        public void Close()
        {
            // This will shut down the clock and set it to a good state for configuration


            Trace.WriteLine("FPGA JTAG Close");


            //* Shut down the clock.  First set .3=0 then shut off clock
            NumBytesToSend = 0;
            // Unlike the 0x08 used in Open and AssertReload, this value clears .3 and sets 0x10.
            pOutputBuffer[NumBytesToSend++] = 0x80; //* Set bit mode 
            pOutputBuffer[NumBytesToSend++] = 0x10; //* Set .3 Low and shut off clock
            pOutputBuffer[NumBytesToSend++] = 0x1B; //* Initial bit 11011, TDI=1, TMS=1 TCK = 0
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);


            // Close waits one second after its unchecked write before closing the handle.
            System.Threading.Thread.Sleep(1000);

            ftdiPort.Close();



        }



        /// <summary>
        /// The length byte holds the clock count minus one, the same convention ShiftIO_Bits uses,
        /// so 0 means a single clock. Any non-zero tms selects data byte 0x3 and zero selects 0x0.
        /// </summary>
        public void ClockTMS(Int16 tms)
        {
            NumBytesToSend = 0;

            pOutputBuffer[NumBytesToSend++] = CMDTMSWO;
            pOutputBuffer[NumBytesToSend++] = 0x0;
            if (tms != 0)
                pOutputBuffer[NumBytesToSend++] = 0x3;
            else
                pOutputBuffer[NumBytesToSend++] = 0x0;

            ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

        }


        public void RunCLK(Int64 cnt)
        {
            Int64 nbytes=0;
            Int64 nbigcnt=0;
            int i;
            UInt16 smalcnt=0;
            byte nbits=0;

            // The count is split into groups of eight plus leftover bits, and each command carries
            // its count minus one. Example: cnt = 1000000 gives nbytes 125000, one full 0xFFFF
            // command, then smalcnt 59464 sent as 59463 (0x47, 0xE8), and nbits 0. For cnt = 13:
            // nbytes 1 is sent as 0, and nbits 5 is sent as 4.
            nbytes = cnt >> 3;
            nbigcnt = nbytes >> 16;
            smalcnt = (UInt16)(nbytes % 65536);
            nbits = (byte)(cnt % 8);

            for (i = 0; i < nbigcnt; i++)
            {
                NumBytesToSend = 0;
                pOutputBuffer[NumBytesToSend++] = 0x8F;
                pOutputBuffer[NumBytesToSend++] = 0xFF;
                pOutputBuffer[NumBytesToSend++] = 0xFF;

                ftStatus= ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
            }

            // The decrement happens only when the count is non-zero, so an empty remainder sends
            // no command instead of wrapping to 0xFFFF.
            if (smalcnt > 0)
            {
                smalcnt--;

                NumBytesToSend = 0;
                pOutputBuffer[NumBytesToSend++] = 0x8F;
                pOutputBuffer[NumBytesToSend++] = (byte)(smalcnt & 0xFF);
                pOutputBuffer[NumBytesToSend++] = (byte)((smalcnt >> 8) & 0xFF);

                ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
            }

            if (nbits > 0)
            {
                nbits--;

                NumBytesToSend = 0;
                pOutputBuffer[NumBytesToSend++] = 0x8E;
                pOutputBuffer[NumBytesToSend++] = nbits;

                ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
            }

        }

        public void Wait(Int64 microsec)
        {
            // Queues 15 clock counts per microsecond. Example: 100 µs gives 1500, which RunCLK
            // sends as 187 groups of eight (written as 186) plus 4 bits (written as 3).
            Int64 rcnt = (microsec * 15);


            RunCLK(rcnt);

            // The stopwatch starts after RunCLK returns and spins the CPU until the requested
            // microseconds have passed. ElapsedTicks * (1e6 / Frequency) converts ticks to
            // microseconds.
            Stopwatch watch = Stopwatch.StartNew();
            double ticksPerMicrosec = 1e6 / Stopwatch.Frequency;
            if (Stopwatch.IsHighResolution)
            {
                do
                {
                } while (watch.ElapsedTicks * ticksPerMicrosec < microsec);

            }
            else
            {
                Trace.WriteLine("No High Resolution Timer Available.");
                Trace.Flush();
                // By the time this is thrown, the clock commands have already been written.
                throw new Exception("On this system the high-resolution timer is not available");
            }
       
        }





        public void ShiftOnly(Int64 lNumBits, ref LenVal plvTdi, ref LenVal plvTdoCaptured, bool iExitShift)
        {


            // The last bit is held back for the TMS command when iExitShift is set. An exact
            // multiple of 8 borrows one byte so that the trailing group is 8 bits. Example: 16
            // bits with exit gives 1 byte, 7 bits, then 1 TMS bit. 13 bits without exit gives 1
            // byte and 5 bits.
            Int64 lNumBytes = lNumBits >> 3;
            int iNumBits = (int)(lNumBits & 7);
            int j;
            int m;


            if (iNumBits == 0)
            {
                lNumBytes--;
                iNumBits = 8;
            }
            if (iExitShift)
            {
                iNumBits--;
            }

            if (lNumBytes > 0)
            {
                ShiftIO_Bytes(lNumBytes, ref plvTdi, ref plvTdoCaptured);
            }
            if (iNumBits > 0)
            {
                ShiftIO_Bits(iNumBits, ref plvTdi, ref plvTdoCaptured);
            }
            // Capture runs only after both shift commands are written. The captured Val is rebuilt
            // with plvTdi.Len zero bytes, so earlier contents are lost.
            if (plvTdoCaptured != null)
            {
                // free old data
                plvTdoCaptured.Val.Clear();

                // allocate new buffer
                plvTdoCaptured.Val.AddRange(new byte[plvTdi.Len]);

                // initialize
                j = plvTdoCaptured.Len;
                plvTdoCaptured.Val[0] = 0;

                if (iNumBits != 0)
                {
                    // The trailing-bits command returns one extra byte, so the read must expect
                    // lNumBytes + 1.
                    lNumBytes += 1;
                }


                //*** This is another half-duplex fix.  The following code has
                //*** to keep performing the bulk read until we get everything
                //*** we expect.
                NumBytesToSend = 0;
                // Polls with no timeout until the whole expected count is queued. A partial read
                // would leave the reverse copy below misaligned.
                do
                {
                    ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);
                }

                while ((NumBytesToRead < lNumBytes) && (ftStatus == FTDI.FT_STATUS.FT_OK));



                //* now read it all
                ftStatus = ftdiPort.Read(pInputBuffer, (uint)lNumBytes, ref NumBytesRead);
                // Received bytes are stored from the highest index down, mirroring the order
                // ShiftIO_Bytes sends them. The last byte lands in Val[0] and is then shifted
                // right. Example: iNumBits 7 shifts by 1, leaving bits 0 to 6.
                for (m = 0; m < lNumBytes; m++)
                {
                    plvTdoCaptured.Val[--j] = pInputBuffer[m];
                }


                // Right shift data by 8-iNumBits since we clocked in MSB aligned
                plvTdoCaptured.Val[0] = (byte)(plvTdoCaptured.Val[0] >> (8 - (iNumBits)));
            }
            // The held-back TDI bit is bit iNumBits of Val[0]. With iNumBits 7 that is mask 0x80,
            // and it selects data byte 0x83 or 0x03.
            if (iExitShift)
            {
                NumBytesToSend = 0;
                pOutputBuffer[NumBytesToSend++] = (plvTdoCaptured != null) ? CMDTMSWR : CMDTMSWO;  //* if we're relevant determines if we read
                pOutputBuffer[NumBytesToSend++] = 0x00;
                if ((plvTdi.Val[0] & ((byte)1 << iNumBits)) != 0)
                    pOutputBuffer[NumBytesToSend++] = 0x83;
                else
                    pOutputBuffer[NumBytesToSend++] = 0x03;
                ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);

                // Here we have to make sure to get the last bit out.
                if (plvTdoCaptured != null)
                {

                    // Polls with no timeout for the one byte the TMS read returns.
                    ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);
                    while (NumBytesToRead < 1 && (ftStatus == FTDI.FT_STATUS.FT_OK))
                    {
                        ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);
                    }

                    if (iExitShift)
                    {
                        if (NumBytesToRead > 0)
                        {
                            byte[] TempBuf = new byte[1];
                            TempBuf[0] = 0;

                            // right shift TempBuf by 8-(iNumBits)-1 and and onto to reconstitute original data
                            ftStatus = ftdiPort.Read(TempBuf, 1, ref NumBytesRead);
                            
                            // Bit 7 of that byte moves to bit iNumBits of Val[0]. Example:
                            // iNumBits 7 shifts by 0 and fills bit 7 above the seven bits already
                            // placed.
                            plvTdoCaptured.Val[0] |= ((byte)((TempBuf[0] & 0x80) >> (8 - (iNumBits) - 1)));

                        }
                    }

                }

            }
            // Leaves NumBytesToRead and ftStatus reflecting the receive queue after the shift.
            // Nothing here reads those values.
            ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);

        }



        private void ShiftIO_Bits(long numbits, ref LenVal plvTdi, ref LenVal plvTdoCaptured)
        {

            // Val[0] is the byte ShiftIO_Bytes leaves unsent, so it supplies the trailing bits.
            // numbits must be 1 to 8 for the length byte numbits - 1 to stay within 0 to 7.
            byte ShiftByte = plvTdi.Val[0];  // TDO and TDI align with byte

            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = (plvTdoCaptured != null) ? CMDBITWR : CMDBITWO;
            pOutputBuffer[NumBytesToSend++] = (byte)(numbits - 1);
            pOutputBuffer[NumBytesToSend++] = ShiftByte;
            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
        }

        /// <summary>
        /// The command carries 3 header bytes plus numBytes, so numBytes must be at most 65533 to
        /// fit pOutputBuffer. The length field is 16 bits wide.
        /// </summary>
        private void ShiftIO_Bytes(Int64 numBytes, ref LenVal plvTdi, ref LenVal plvTdoCaptured)
        {
            ftStatus = ftdiPort.GetRxBytesAvailable(ref NumBytesToRead);
            long NumReadByte = numBytes - 1;
            int j;

            NumBytesToSend = 0;
            pOutputBuffer[NumBytesToSend++] = (plvTdoCaptured != null) ? CMDBYTEWR : CMDBYTEWO;
            // The length is written as count minus one, low byte first. Example: numBytes 300
            // gives 299, sent as 0x2B and 0x01.
            pOutputBuffer[NumBytesToSend++] = (byte)(NumReadByte & 0xff);
            pOutputBuffer[NumBytesToSend++] = (byte)((NumReadByte >> 8) & 0xff);

            j = plvTdi.Len;
            // Bytes are sent from index Len - 1 downward, so the highest index goes out first.
            for (long i = 0; i < numBytes; i++)
            {
                pOutputBuffer[NumBytesToSend++] = plvTdi.Val[--j];
            }

            ftStatus = ftdiPort.Write(pOutputBuffer, NumBytesToSend, ref NumBytesSent);
        }

    }
}
