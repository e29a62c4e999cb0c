/*
 * Logs process job data and S16 replies. disp_DshPrj prints the job fields and three counted lists
 * that share one loop index. disp_DshPrjIdList and disp_DshPrjStateList print job ids, with the
 * latter pairing prj_list and state_list by position. disp_DshS16Rsp and disp_DshS16MultiPrjRsp
 * take the function number from the caller for their header and show acka as false or true.
 * disp_DshPrjCmd prints a command with its parameter names and formatted values.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_prj_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshPrj(ref DshEngClass.DshPrj info)
        {
            OutLog("----- DshPrj Class Information -----");
            OutLog("    prjid          = " + info.prjid);
            OutLog("    state          = " + info.state.ToString());
            OutLog("    mf             = " + info.mf.ToString());
            OutLog("    carid_count    = " + info.carid_count.ToString());
            // i is declared outside the first loop so that the later loops can reuse it, and each
            // of them resets it to 0.
            int i = 0;
            for (; i < info.carid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.carid_list[i]);
            }
            OutLog("    mid_count      = " + info.mid_count.ToString());
            for (i = 0; i < info.mid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.mid_list[i]);
            }
            OutLog("    prrecipemethod = " + info.prrecipemethod.ToString());
            OutLog("    rcpid          = " + info.rcpid);
            OutLog("    prprocessstart = " + info.prprocessstart.ToString());
            OutLog("    ceid_count     = " + info.ceid_count.ToString());
            // The count comes from ceid_count, while the items come from pause_ceid_list.
            for (i = 0; i < info.ceid_count; i++)
            {
                OutLog("       " + i.ToString() + ". " + info.pause_ceid_list[i].ToString());
            }
            OutLog("");
        }

        public static void disp_DshPrjIdList(ref DshEngClass.DshPrjIdList info)
        {
            OutLog("----- DshPrjIdList Class Information -----");
            OutLog("    id count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }

        /// <summary>
        /// func only shapes the output: it sets the header and decides whether prjid appears. For
        /// example, func 6 gives "S16F6" and a prjobid line, and any other value omits that line.
        /// </summary>
        public static void disp_DshS16Rsp(int func, ref DshEngClass.DshS16Rsp info)
        {
            OutLog("----- DshS16Rsp Class - S16F" + func.ToString() + " -----");
            if (func == 6)
            {
                OutLog("    prjobid   = " + info.prjid);
            }
            // acka is shown as a boolean: 0 logs false and any nonzero value logs true.
            if (info.acka == 0x0)
            {
                OutLog("    acka      = false");
            }
            else
            {
                OutLog("    acka      = true");
            }
            int cnt = info.count;
            OutLog("    err_count = " + cnt.ToString());
            // A count of 0 or less writes only the err_count line before the closing blank line.
            if (cnt > 0)
            {
                for (int i = 0; i < cnt; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog("         errtext = " + info.list[i].errtext);
                }
            }
            OutLog("");
        }

        public static void disp_DshS16MultiPrjRsp(int func, ref DshEngClass.DshS16MultiPrjRsp info)
        {
            OutLog("----- DshS16MultiPrjRsp Class - S16F" + func.ToString() + " -----");
            // The job list and the error list have independent counts, prj_count and err_count,
            // which are printed on either side of acka.
            int cnt = info.prj_count;
            OutLog("    prj_count = " + cnt.ToString());
            int i = 0;
            for (; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
            }
            if (info.acka == 0x0)
            {
                OutLog("    acka      = false");
            }
            else
            {
                OutLog("    acka      = true");
            }
            // cnt is reused for the error count, and i is reset by the loop that follows.
            cnt = info.err_count;
            OutLog("    err_count = " + cnt.ToString());
            for (i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                OutLog("         errtext = " + info.err_list[i].errtext);
            }
            OutLog("");
        }

        public static void disp_DshPrjStateList(ref DshEngClass.DshPrjStateList info)
        {
            OutLog("----- DshPrjStateList Class -----");
            int cnt = info.count;
            OutLog("   count      = " + cnt.ToString());
            int i = 0;
            for (; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". prjid   = " + info.prj_list[i]);
                // state_list is read with the same index as prj_list, so both lists must hold at
                // least count items.
                OutLog("         state   = " + info.state_list[i].ToString());
            }
            OutLog("");
        }

        public static void disp_DshPrjCmd(ref DshEngClass.DshPrjCmd info)
        {
            OutLog("----- DshPrjCmd Class -----");
            OutLog("    prjobid  = " + info.prjid);
            OutLog("    command  = " + info.cmd);
            OutLog("    cp count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". cpname = " + info.list[i].name);
                // Each parameter value is rendered from its pointer, format and size.
                string sout = DshEngClass.DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format,
                    info.list[i].size);
                OutLog("         cpval  = " + sout);
            }
            OutLog("");
        }
    }
}
