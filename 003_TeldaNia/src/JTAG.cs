using System;
using System.Diagnostics;
using System.IO;

namespace TeldaNia
{
    /// <summary>
    /// Plays an XSVF file (serial vector format) through a JTAGPort to load the camera's FPGA.
    /// The TAP controller is walked with ClockTMS; values travel as LenVal, most significant byte
    /// first; TDO is compared with the expected value under the mask, and a mismatch is retried as
    /// often as XREPEAT allows before the load fails.
    /// </summary>
    class JTAG
    {
        #region XSVF instructions and TAP states
        private const byte XCOMPLETE = 0x00;
        private const byte XTDOMASK = 0x01;
        private const byte XSIR = 0x02;
        private const byte XSDR = 0x03;
        private const byte XRUNTEST = 0x04;
        private const byte XREPEAT = 0x07;
        private const byte XSDRSIZE = 0x08;
        private const byte XSDRTDO = 0x09;
        private const byte XSDRB = 0x0C;
        private const byte XSDRC = 0x0D;
        private const byte XSDRE = 0x0E;
        private const byte XSDRTDOB = 0x0F;
        private const byte XSDRTDOC = 0x10;
        private const byte XSDRTDOE = 0x11;
        private const byte XSTATE = 0x12;
        private const byte XENDIR = 0x13;
        private const byte XENDDR = 0x14;
        private const byte XSIR2 = 0x15;
        private const byte XCOMMENT = 0x16;
        private const byte XWAIT = 0x17;

        private const byte RESET = 0, IDLE = 1, SHIFTDR = 4, EXIT1DR = 5, PAUSEDR = 6, SHIFTIR = 11, PAUSEIR = 13;

        /// <summary>The next TAP state for each state, with TMS 0 and with TMS 1.</summary>
        private static readonly byte[,] nextState = {
            { 1, 0 }, { 1, 2 }, { 3, 9 }, { 4, 5 }, { 4, 5 }, { 6, 8 }, { 6, 7 }, { 4, 8 },
            { 1, 2 }, { 10, 0 }, { 11, 12 }, { 11, 12 }, { 13, 15 }, { 13, 14 }, { 11, 15 }, { 1, 2 } };
        #endregion

        private JTAGPort port;
        private byte state;
        private byte[] xsvf;
        private int pos;

        public delegate void LoadProgressEvent(Object source, LoadProgressArgs args);
        public event LoadProgressEvent LoadProgress;

        public JTAG(JTAGPort port)
        {
            this.port = port;
        }

        /// <summary>
        /// Opens the camera's JTAG port; throws when it can't.
        /// </summary>
        public void Open(DORVILIACamera camera)
        {
            if (port.Open(camera.JTAGPortID) != 0)
                throw new Exception("Cannot open JTAG port " + camera.JTAGPortID);
        }

        public void AssertReload()
        {
            port.AssertReload();
        }

        public void Close()
        {
            port.Close();
        }

        /// <summary>
        /// Plays the file. Raises Loading with the percent of the file played and Completed at its
        /// end; raises Failed and throws on a TDO mismatch or a bad file.
        /// </summary>
        public void Load(string filename)
        {
            try
            {
                play(File.ReadAllBytes(filename));
            }
            catch (Exception e)
            {
                Trace.WriteLine("XSVF load failed: " + e.Message);
                progress(100, LoadProgressArgs.LoadStatusEnum.Failed);
                throw;
            }
            progress(100, LoadProgressArgs.LoadStatusEnum.Completed);
        }

        private void play(byte[] file)
        {
            xsvf = file;
            pos = 0;
            long sdrSize = 0;
            long runTest = 0;
            int repeat = 32;
            byte endIR = IDLE, endDR = IDLE;
            LenVal tdi, mask = null, expected = null;
            int percent = -1;

            gotoState(RESET);
            while (true)
            {
                byte instruction = next();
                switch (instruction)
                {
                    case XCOMPLETE:
                        return;
                    case XTDOMASK:
                        mask = value(sdrSize);
                        break;
                    case XSIR:
                    case XSIR2:
                        long irSize = (instruction == XSIR) ? next() : number(2);
                        tdi = value(irSize);
                        shift(SHIFTIR, irSize, tdi, null, null, 0, true);
                        endShift(endIR, runTest);
                        break;
                    case XSDR:
                    case XSDRTDO:
                        tdi = value(sdrSize);
                        if (instruction == XSDRTDO)
                            expected = value(sdrSize);
                        shift(SHIFTDR, sdrSize, tdi, expected, mask, repeat, true);
                        endShift(endDR, runTest);
                        break;
                    case XSDRB:
                    case XSDRC:
                    case XSDRE:
                    case XSDRTDOB:
                    case XSDRTDOC:
                    case XSDRTDOE:
                        tdi = value(sdrSize);
                        bool compare = instruction >= XSDRTDOB;
                        if (compare)
                            expected = value(sdrSize);
                        bool last = (instruction == XSDRE || instruction == XSDRTDOE);
                        shift(SHIFTDR, sdrSize, tdi, compare ? expected : null, mask, 0, last);
                        if (last)
                            endShift(endDR, 0);
                        break;
                    case XRUNTEST:
                        runTest = number(4);
                        break;
                    case XREPEAT:
                        repeat = next();
                        break;
                    case XSDRSIZE:
                        sdrSize = number(4);
                        break;
                    case XSTATE:
                        gotoState(next());
                        break;
                    case XENDIR:
                        endIR = (next() == 0) ? IDLE : PAUSEIR;
                        break;
                    case XENDDR:
                        endDR = (next() == 0) ? IDLE : PAUSEDR;
                        break;
                    case XCOMMENT:
                        while (next() != 0) { }
                        break;
                    case XWAIT:
                        byte waitState = next();
                        byte endState = next();
                        long microsec = number(4);
                        gotoState(waitState);
                        port.Wait(microsec);
                        gotoState(endState);
                        break;
                    default:
                        throw new Exception(String.Format("Unknown XSVF instruction 0x{0:X2} at {1}", instruction, pos - 1));
                }
                if (100 * pos / xsvf.Length != percent)
                {
                    percent = 100 * pos / xsvf.Length;
                    progress(percent, LoadProgressArgs.LoadStatusEnum.Loading);
                }
            }
        }

        /// <summary>
        /// Shifts the bits in from the shift state (entered if the TAP is elsewhere) and, with a
        /// value expected, compares the TDO; a mismatch goes through Pause back to Shift and shifts
        /// again, up to repeat more times.
        /// </summary>
        private void shift(byte shiftState, long bits, LenVal tdi, LenVal expected, LenVal mask, int repeat, bool exit)
        {
            LenVal captured = (expected == null) ? null : new LenVal();
            for (int attempt = 0; ; attempt++)
            {
                gotoState(shiftState);
                port.ShiftOnly(bits, ref tdi, ref captured, exit);
                if (exit)
                    state = (byte)(shiftState + 1);
                if (expected == null || LenVal.EqualLenVal(expected, captured, mask))
                    return;
                if (attempt >= repeat)
                    throw new Exception("TDO mismatch");
                gotoState((byte)(shiftState + 2));
            }
        }

        /// <summary>
        /// Moves from Exit1 to the end state; in Run-Test/Idle it waits the run-test time.
        /// </summary>
        private void endShift(byte endState, long runTest)
        {
            gotoState(endState);
            if (endState == IDLE && runTest > 0)
                port.Wait(runTest);
        }

        /// <summary>
        /// Clocks TMS along the shortest way to the target; Test-Logic-Reset always takes five
        /// clocks with TMS high.
        /// </summary>
        private void gotoState(byte target)
        {
            if (target > 15)
                throw new Exception("Bad TAP state " + target);
            if (target == RESET)
            {
                for (int i = 0; i < 5; i++)
                    port.ClockTMS(1);
                state = RESET;
                return;
            }
            while (state != target)
            {
                short tms = (short)((distance(nextState[state, 0], target) <= distance(nextState[state, 1], target)) ? 0 : 1);
                port.ClockTMS(tms);
                state = nextState[state, tms];
            }
        }

        private static int distance(byte from, byte to)
        {
            int[] steps = new int[16];
            for (int i = 0; i < 16; i++)
                steps[i] = -1;
            System.Collections.Generic.Queue<byte> queue = new System.Collections.Generic.Queue<byte>();
            steps[from] = 0;
            queue.Enqueue(from);
            while (queue.Count > 0)
            {
                byte s = queue.Dequeue();
                for (int tms = 0; tms < 2; tms++)
                {
                    byte n = nextState[s, tms];
                    if (steps[n] < 0)
                    {
                        steps[n] = steps[s] + 1;
                        queue.Enqueue(n);
                    }
                }
            }
            return steps[to];
        }

        private byte next()
        {
            if (pos >= xsvf.Length)
                throw new Exception("XSVF file ends early");
            return xsvf[pos++];
        }

        /// <summary>A big-endian number of the given bytes.</summary>
        private long number(int bytes)
        {
            long n = 0;
            for (int i = 0; i < bytes; i++)
                n = (n << 8) | next();
            return n;
        }

        /// <summary>A value of the given bits, in whole bytes.</summary>
        private LenVal value(long bits)
        {
            LenVal lv = new LenVal();
            for (long i = 0; i < (bits + 7) / 8; i++)
                lv.Val.Add(next());
            return lv;
        }

        private void progress(int percent, LoadProgressArgs.LoadStatusEnum status)
        {
            LoadProgressEvent handler = LoadProgress;
            if (handler != null)
                handler(this, new LoadProgressArgs(percent, status));
        }
    }
}
