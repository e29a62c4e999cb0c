/*
 * Logs limit definitions and the reply to a limit request. disp_DshLimitList walks list up to
 * count and hands each DshLimit to disp_DshLimit, which prints the vid and name and then each
 * limit id with its upper and lower bound. disp_DshLimitRspList prints vlaack and, for each vid,
 * its lvack and every limit id with its limitack.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_limit_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshLimitList(ref DshEngClass.DshLimitList info)
        {
            OutLog("===== DshLimitList Information =====");
            OutLog("    vid count  = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // The element is held in a local so that it can be passed by ref to disp_DshLimit.
                DshEngClass.DshLimit item = info.list[i];
                disp_DshLimit(ref item);
            }
            OutLog("");
        }

        public static void disp_DshLimit(ref DshEngClass.DshLimit info)
        {
            OutLog("----- DshLimit Class Information -----");
            OutLog("    vid            = " + info.vid.ToString() + "  " + info.name);
            OutLog("    limitid count  = " + info.count.ToString());
            // When count is 0 only the header, vid and count lines and the closing blank line are
            // written.
            if (info.count > 0)
            {
                string sout = "";
                for (int i = 0; i < info.count; i++)
                {
                    OutLog("      " + i.ToString() + ". limit id = " + info.id_list[i].ToString());
                    // Both bounds use the single format shared by the whole vid and a size of 1,
                    // so each upper_db and lower_db entry is rendered as one item.
                    sout = DshLib.DshPtrToFmtDataString(info.upper_db[i], info.format, 1);
                    OutLog("         upperdb  = " + sout);
                    sout = DshLib.DshPtrToFmtDataString(info.lower_db[i], info.format, 1);
                    OutLog("         lowerdb  = " + sout);
                }
            }
            OutLog("");
        }

        public static void disp_DshLimitRspList(ref DshEngClass.DshLimitRspList info)
        {
            OutLog("----- DshLimitRspList Class Information -----");
            OutLog("    vlaack   = " + info.vlaack.ToString());
            OutLog("    count    = " + info.count.ToString());
            for (int i = 0; i < info.count; i++)
            {
                // A DshV is built from each vid only to read its name for this log line.
                DshV dv = new DshV(info.list[i].vid);
                OutLog("    " + i.ToString() + ". vid    = " + info.list[i].vid.ToString() + "  " + dv.name);
                OutLog("       lvack  = " + info.list[i].lvack.ToString());
                OutLog("       idcount= " + info.list[i].count.ToString());
                for (int j = 0; j < info.list[i].count; j++)
                {
                    OutLog("         " + j.ToString() + ". limitid = " + info.list[i].limit_id[j].ToString());
                    OutLog("            limitack= " + info.list[i].limitack[j].ToString());
                }
            }
        }

    }
}
