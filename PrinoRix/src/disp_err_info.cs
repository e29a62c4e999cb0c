/*
 * Logs one unmanaged TERR_INFO error record, reading its errtext through the ANSI char pointer it
 * holds.
 */
using System.Runtime.InteropServices;

using DshEngClass;

namespace PrinoRix
{
    class disp_err_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_TERR_INFO(int i, ref DshEngClass.TERR_INFO info)
        {
            // The caller passes a zero-based index and it is shown one-based, so index 0 is logged
            // as "1.".
            i++;
            string sout = "";
            sout = Marshal.PtrToStringAnsi(info.errtext);
            OutLog("    " + i.ToString() + ". errcode = " + info.errcode.ToString());
            OutLog("       errtext = " + sout);
        }

    }
}
