/*
 * Writes collection-event and report contents to the main form's log. disp_DshCeContent prints the
 * event id with a name looked up through a DshCE object, then each report with its name and each
 * variable through disp_DshV_Value, unless the display mode is ID-only. disp_DshRpContent does the
 * same for a single report. disp_DshV_Value recurses into list-format values one indent level
 * deeper, but only when SKIP_LIST_VID is 0.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class disp_ce_info
    {
        static int	SKIP_LIST_VID = 1; // 0 -> no skip / 1 -> skip

        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshCeContent(ref DshEngClass.DshCeContent info)
        {
            OutLog("----- DshCeContent Class Information-----");

            DshEngClass.DshCE dc = new DshEngClass.DshCE(info.ceid);
            OutLog("  ceid      = " + info.ceid.ToString() + "  " + dc.name);
            // In ID-only mode only the header and ceid lines are written, and no report data is
            // read.
            if (formCE.disp_ce_mode == (int)formMain.CE_CONTENT_KIND.CE_ID_ONLY)
            {
                return;
            }
            int rcnt = info.count;
            OutLog("  rp count  = " + rcnt.ToString());
            if (rcnt > 0)
            {
                for (int i = 0; i < rcnt; i++)
                {
                    // A lookup object is created for each report only to print its name, and it is
                    // disposed at the end of that loop pass.
                    DshEngClass.DshReport dr = new DshEngClass.DshReport(info.rp_list[i].rpid);
                    OutLog("  " + i.ToString() + ". rpid = " + info.rp_list[i].rpid.ToString() + "  " + dr.name);
                    int vcnt = info.rp_list[i].count;
                    OutLog("     v_count = " + vcnt.ToString());
                    if (vcnt > 0)
                    {
                        for (int j = 0; j < vcnt; j++)
                        {
                            DshEngClass.DshV_Value dvl = info.rp_list[i].v_list[j];
                            disp_DshV_Value(ref dvl, j, 0);
                        }
                    }
                    dr.Dispose();
                }
            }
            dc.Dispose();
        }

        public static void disp_DshRpContent(ref DshEngClass.DshRpContent info)
        {
            OutLog("----- DshRpContent Class Information-----");

            DshEngClass.DshReport dr = new DshEngClass.DshReport(info.rpid);
            OutLog("  rpid      = " + info.rpid.ToString() + "  " + dr.name);
            int vcnt = info.count;
            OutLog("    v count   = " + vcnt.ToString());
            if (vcnt > 0)
            {
                for (int j = 0; j < vcnt; j++)
                {
                    DshEngClass.DshV_Value dvl = info.v_list[j];
                    disp_DshV_Value(ref dvl, j, 0);
                }
            }
            dr.Dispose();
        }

        public static void disp_DshV_Value(ref DshEngClass.DshV_Value info, int i, int lvl)
        {
            DshEngClass.DshV dv = new DshEngClass.DshV(info.vid);
            string pads = "";

            // Each level adds four spaces in front, so level 2 puts eight spaces ahead of the vid
            // line's usual four-space indent.
            for (int k = 0; k < lvl; k++)
            {
                pads = "    " + pads;
            }
            OutLog(pads + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + dv.name);
            OutLog(pads + "       format = " + info.format.ToString());
            OutLog(pads + "       size   = " + info.size.ToString());
            // With SKIP_LIST_VID at 1, a list value prints only its vid, format and size lines,
            // with no items and no value line.
            if (info.format == DshEngClass.HSMS.SECS2_FMT_LIST)
            {
                if (SKIP_LIST_VID == 0)
                {
                    int cnt = info.count;
                    for (int j = 0; j < cnt; j++)
                    {
                        disp_DshV_Value(ref info.v_L_list.list[j], j, lvl + 1);
                    }
                }
            }
            else
            {
                // Non-list values are turned into text from the raw pointer, using their format
                // and size.
                string val = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
                OutLog(pads + "       v value= " + val);
            }
            dv.Dispose();
        }
    }
}
