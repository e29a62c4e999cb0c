 
/*
 * Logs a remote command and its reply. disp_DshRCmd prints each parameter's name and value. When a
 * parameter's format is the SECS-II list format, its size is taken as the number of items, and
 * each item is read from the matching sub_list entry. disp_DshRCmdRsp prints hcack and the
 * acknowledgement for each named parameter.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_rc_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshRCmd(ref DshEngClass.DshRCmd info)
        {
            OutLog("----- DshRCmd Class Information -----");
            OutLog("    rcmd       = " + info.cmd);
            OutLog("    para count = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". cp name = " + info.list[i].name);
                string str = DshEngClass.DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         cp val  = " + str);
                // For a list parameter, size counts items rather than bytes: size 3 prints
                // sub_list[i].list[0] to list[2], each item with its own format and size.
                if (info.list[i].format == HSMS.SECS2_FMT_LIST)
                {
                    for (int j = 0; j < info.list[i].size; j++)
                    {
                        str = DshEngClass.DshLib.DshPtrToFmtDataString(info.sub_list[i].list[j].value,
                            info.sub_list[i].list[j].format, info.sub_list[i].list[j].size);
                        OutLog("        " + j.ToString() + ". value = " + str);
                    }
                }
            }
            OutLog("");
        }

        public static void disp_DshRCmdRsp(ref DshEngClass.DshRCmdRsp info)
        {
            OutLog("----- DshRCmdRsp Class Information -----");
            OutLog("    hcack  = " + info.hcack.ToString());
            OutLog("    count  = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // Each reply entry pairs a parameter name with its own ack code.
                OutLog("      " + i.ToString() + ". cp_name = " + info.list[i].cp_name);
                OutLog("         cp_ack   = " + info.list[i].cp_ack.ToString());
            }
            OutLog("");
        }
    }
}
