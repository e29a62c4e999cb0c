/*
 * Logs an unmanaged TRTC_INFO reticle record. Its id, location and type are ANSI char pointers
 * decoded with Marshal.PtrToStringAnsi, while the counts and statuses are printed as numbers.
 */
using System.Runtime.InteropServices;

using DshEngClass;

namespace PrinoRix
{
    class disp_rtc_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_TRTC_INFO(ref DshEngClass.TRTC_INFO info)
        {
            OutLog(" ----- Reticle Information --------");
            // A zero pointer decodes to null, leaving only the label on the line.
            OutLog("    rtcid              = " + Marshal.PtrToStringAnsi(info.rtcid));
            OutLog("    exposure count     = " + info.expo_count.ToString());
            OutLog("    quaification times = " + info.q_time.ToString());
            OutLog("    Id  status         = " + info.id_status.ToString());
            OutLog("    allocation status  = " + info.alloc_status.ToString());
            OutLog("    location id        = " + Marshal.PtrToStringAnsi(info.location));
            OutLog("    reticle type       = " + Marshal.PtrToStringAnsi(info.rtc_type));
        }

    }
}
