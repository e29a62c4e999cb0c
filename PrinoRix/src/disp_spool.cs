/*
 * Prints a spool setting and a spool response to the main form's log, listing each stream with its
 * functions in the form SxFy. disp_DshSpool scans a fixed table of 128 stream slots and skips the
 * empty ones, while disp_DshSpoolRsp walks only the first count entries and also prints each
 * stream's ack.
 */
using System.Windows.Forms;

using DshEngClass;

namespace PrinoRix
{
    class disp_spool
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshSpool(ref DshEngClass.DshSpool info)
        {
            OutLog("----- DshSpool Class Information -----");
            // Reads exactly 128 entries of info.list, so the list needs at least that many; a null
            // slot or a slot with count 0 prints nothing.
            for (int i = 0; i < 128; i++)
            {
                if (info.list[i] == null || info.list[i].count == 0) continue;
                int sm = info.list[i].stream;
                OutLog("      stream  = S" + sm.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    // A stream of 6 whose func_list holds 11 prints the line "0. S6F11".
                    OutLog("      " + j.ToString() + ". S" + sm.ToString() + "F" + info.list[i].func_list[j].ToString());
                }
                OutLog("");
            }
            OutLog("");

        }

        public static void disp_DshSpoolRsp(ref DshEngClass.DshSpoolRsp info)
        {
            OutLog("----- DshSpoolRsp Class Information -----");
            OutLog("    rsack   = " + info.rsack.ToString());
            OutLog("    count   = " + info.count.ToString());
            // Entries here are not checked for null, and only the first info.count entries are
            // read.
            for (int i = 0; i < info.count; i++)
            {
                int sm = info.list[i].stream ;
                OutLog("      stream  = S" + sm.ToString());
                OutLog("      strack  = " + info.list[i].strack.ToString());
                OutLog("      f count = " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    // With no ". " separator this prints "0S6F11" for the same input.
                    OutLog("      " + j.ToString() + "S" + sm.ToString() + "F" + info.list[i].func_list[j].ToString());
                }
            }
            OutLog("");
        }
    }
}
