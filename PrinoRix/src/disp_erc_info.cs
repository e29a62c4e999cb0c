/*
 * Writes a DshERCmd to the main form's log as indented text: a header, objspec, command and
 * parameter count, then each parameter's name and its value in one of three layouts chosen by its
 * flags. OutLog appends a newline and forwards to formMain.fm, so every line lands in the same
 * log. Values are turned into text by DshLib.DshPtrToFmtDataString from each item's value, format
 * and size.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_erc_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshERCmd(ref DshEngClass.DshERCmd info)
        {
            OutLog("----- DshERCmd Class Information -----");
            OutLog("    objspec    = " + info.objspec);
            OutLog("    command    = " + info.cmd);
            OutLog("    para count = " + info.count.ToString());

            // j is declared once and reused by both inner loops; each for resets it to 0.
            int j = 0;
            int i;
            string sout = "";
            for (i = 0; i < info.count; i++)
            {
                // The name line is written for every entry, including those skipped just below
                // because their count is 0.
                OutLog("      " + i.ToString() + ". cpname = " + info.list[i].para_list[0].name);
                if (info.list[i].count == 0) continue;
                // multi_flag 0 with no sub_list entry prints one value; multi_flag 0 with a
                // sub_list entry prints each data_list item; multi_flag 1 prints each mlist name
                // and value pair; any other multi_flag prints only the name line.
                if (info.list[i].multi_flag == 0 && info.sub_list[i] == null)
                {
                    sout = DshEngClass.DshLib.DshPtrToFmtDataString(info.list[i].para_list[0].value, info.list[i].para_list[0].format,
                        info.list[i].para_list[0].size);
                    OutLog("         cpval  = " + sout);
                }
                else if (info.list[i].multi_flag == 0 && info.sub_list[i] != null)
                {
                    // The number of items comes from sub_list[i].count, not from list[i].count.
                    OutLog("         multi data count = " + info.sub_list[i].count.ToString());
                    for (j = 0; j < info.sub_list[i].count; j++)
                    {
                        sout = DshLib.DshPtrToFmtDataString(info.sub_list[i].data_list[j].value, info.sub_list[i].data_list[j].format,
                            info.sub_list[i].data_list[j].size);
                        OutLog("           " + j.ToString() + ", cpval  = " + sout);
                    }
                }
                else if (info.list[i].multi_flag == 1)
                {
                    OutLog("         multi para count = " + info.mlist[i].count.ToString());
                    for (j = 0; j < info.mlist[i].count; j++)
                    {
                        OutLog("        " + j.ToString() + ". cpname = " + info.mlist[i].para_list[j].name);
                        sout = DshLib.DshPtrToFmtDataString(info.mlist[i].para_list[j].value, info.mlist[i].para_list[j].format,
                            info.mlist[i].para_list[j].size);
                        OutLog("            cpval  = " + sout);
                    }
                }
            }
            OutLog("");
        }
    }
}
