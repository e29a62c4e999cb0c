/*
 * Logs a DshFPP: its id, name, mdln, softrev and state, then each ccode_list entry with its code
 * value and the values of its parameters, nested two levels deep. Both loops run to the counts
 * stored in the object rather than to array lengths, so ccode_count and each para_count must not
 * exceed their lists. Every value is rendered by DshPtrToFmtDataString from its own pointer,
 * format and size.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_fpp_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshFPP(ref DshEngClass.DshFPP info)
        {
            OutLog("----- Class DshFPP - FPP_info() -----");
            OutLog("    id         = " + info.fppid);
            OutLog("    name       = " + info.name);
            OutLog("    mdln       = " + info.mdln);
            OutLog("    softrev    = " + info.softrev);
            OutLog("    state      = " + info.state.ToString());
            OutLog("    ccode_count= " + info.ccode_count.ToString());
            for (int i = 0; i < info.ccode_count; i++)
            {
                // The code value uses the entry's own ccode_format and ccode_size, separate from
                // the format and size of its parameters.
                OutLog("     " + i.ToString() + ". ccode  = " + DshEngClass.DshLib.DshPtrToFmtDataString(info.ccode_list[i].ccode,
                    info.ccode_list[i].ccode_format, info.ccode_list[i].ccode_size));
                OutLog("      para_count = " + info.ccode_list[i].para_count.ToString());
                // para_count is read per ccode entry, so entries can carry different numbers of
                // parameters.
                for (int j = 0; j < info.ccode_list[i].para_count; j++)
                {
                    OutLog("        " + j.ToString() + ". ppara = " + DshEngClass.DshLib.DshPtrToFmtDataString(info.ccode_list[i].para_list[j].value,
                        info.ccode_list[i].para_list[j].format, info.ccode_list[i].para_list[j].size));
                }
            }
            OutLog("");
        }
    }
}
