using DshEngClass;

namespace PrinoRix
{
    class disp_erc_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// Prints an enhanced remote command: object spec, command, then each parameter with its
        /// value or values.
        /// </summary>
        public static void disp_DshERCmd(ref DshEngClass.DshERCmd info)
        {
            OutLog("----- DshERCmd Class Information -----");
            OutLog("    objspec    = " + info.objspec);
            OutLog("    command    = " + info.cmd);
            OutLog("    para count = " + info.count.ToString());

            int rc = 0;
            int i4, cc;
            string sout = "";
            for (i4 = 0; i4 < info.count; i4++)
            {
                // The name always comes from the first entry of para_list, whatever the
                // multi_flag.
                OutLog("      " + i4.ToString() + ". cpname = " + info.list[i4].para_list[0].name);
                cc = info.list[i4].count;
                // A parameter with count zero prints only its name.
                if (cc == 0) continue;
                // multi_flag 0 with no sub_list entry means a single value; multi_flag 0 with a
                // sub_list entry means a list of values under one name.
                if (info.list[i4].multi_flag == 0 && info.sub_list[i4] == null)
                {
                    sout = DshEngClass.DshLib.DshPtrToFmtDataString(info.list[i4].para_list[0].value, info.list[i4].para_list[0].format,
                        info.list[i4].para_list[0].size);
                    OutLog("         cpval  = " + sout);
                }
                else if (info.list[i4].multi_flag == 0 && info.sub_list[i4] != null)
                {
                    OutLog("         multi data count = " + info.sub_list[i4].count.ToString());
                    for (rc = 0; rc < info.sub_list[i4].count; rc++)
                    {
                        sout = DshLib.DshPtrToFmtDataString(info.sub_list[i4].data_list[rc].value, info.sub_list[i4].data_list[rc].format,
                            info.sub_list[i4].data_list[rc].size);
                        OutLog("           " + rc.ToString() + ", cpval  = " + sout);
                    }
                }
                else if (info.list[i4].multi_flag == 1)
                {
                    OutLog("         multi para count = " + info.mlist[i4].count.ToString());
                    for (rc = 0; rc < info.mlist[i4].count; rc++)
                    {
                        OutLog("        " + rc.ToString() + ". cpname = " + info.mlist[i4].para_list[rc].name);
                        sout = DshLib.DshPtrToFmtDataString(info.mlist[i4].para_list[rc].value, info.mlist[i4].para_list[rc].format,
                            info.mlist[i4].para_list[rc].size);
                        OutLog("            cpval  = " + sout);
                    }
                }
            }
            OutLog("");
        }
    }
}
