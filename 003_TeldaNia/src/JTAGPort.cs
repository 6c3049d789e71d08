/*
 * Declares what a JTAG adapter must provide: opening and closing by an ID, driving TMS and the
 * clock, waiting, shifting bit data, and asserting reload.
 */
using System;
using System.IO.Ports;

namespace TeldaNia {
    interface JTAGPort {
        Int32 Open(String sID);
        void Close();
        void ClockTMS(short tms);
        void RunCLK(Int64 cnt);
        void Wait(Int64 microsec);
        void ShiftOnly(Int64 lNumBits, ref LenVal plvTdi, ref LenVal plvTdoCaptured, bool iExitShift);
        void AssertReload();
    }
}
