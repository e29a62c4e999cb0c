/*
 * Logs port requests and replies. Three request loggers print their header fields and then each
 * parameter or port: DshPortAction is keyed by port number, DshPortGroupAction by group name, and
 * DshPortAccess carries only a mode and a port list. Three reply loggers print caack followed by
 * each error code and text. Each method copies count into cnt once, loops up to it, and ends with
 * a blank line that separates blocks in the log.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_port
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// Prints the action and numeric port, then each parameter's name and its formatted value.
        /// </summary>
        public static void disp_DshPortAction(ref DshEngClass.DshPortAction info)
        {
            OutLog("----- DshPortAction Class -----");
            OutLog("    action     = " + info.action);
            OutLog("    port       = " + info.port.ToString());
            int cnt = info.count;
            OutLog("    para count = " + cnt.ToString());
            string sout = "";
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". para name = " + info.list[i].name);
                // The value is rendered from its pointer, format and size, the same way as in the
                // other display classes.
                sout = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         para val  = " + sout);
            }
            OutLog("");
        }

        /// <summary>
        /// Same layout as disp_DshPortAction, but the target is group_name rather than a port
        /// number.
        /// </summary>
        public static void disp_DshPortGroupAction(ref DshEngClass.DshPortGroupAction info)
        {
            OutLog("----- DshPortGroupAction Class -----");
            OutLog("    action     = " + info.action);
            OutLog("    group name = " + info.group_name);
            int cnt = info.count;
            OutLog("    para count = " + cnt.ToString());
            string sout = "";
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". para name = " + info.list[i].name);
                sout = DshLib.DshPtrToFmtDataString(info.list[i].value, info.list[i].format, info.list[i].size);
                OutLog("         para val  = " + sout);
            }
            OutLog("");
        }

        /// <summary>
        /// Only port numbers are listed, so no values pass through DshPtrToFmtDataString.
        /// </summary>
        public static void disp_DshPortAccess(ref DshEngClass.DshPortAccess info)
        {
            OutLog("----- DshPortAccess Class -----");
            OutLog("    mode       = " + info.mode);
            int cnt = info.count;
            OutLog("    port count = " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". port = " + info.port_list[i].ToString());
            }
            OutLog("");
        }

        /// <summary>
        /// errtext is concatenated as stored in the list entry, unlike TERR_INFO, whose text is
        /// read from a pointer.
        /// </summary>
        public static void disp_DshCarActionRsp(ref DshEngClass.DshCarActionRsp info)
        {
            OutLog("----- DshCarActionRsp Class -----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }

        /// <summary>
        /// The layout matches disp_DshCarActionRsp; only the header differs.
        /// </summary>
        public static void disp_DshPortActionRsp(ref DshEngClass.DshPortActionRsp info)
        {
            OutLog("----- DshPortActionRsp Class (S3F23,F25)-----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }

        /// <summary>
        /// Each error line is preceded by the port it refers to.
        /// </summary>
        public static void disp_DshPortAccessRsp(ref DshEngClass.DshPortAccessRsp info)
        {
            OutLog("----- DshPortAccessRsp Class -----");
            OutLog("    caack    = " + info.caack.ToString());
            int cnt = info.count;
            OutLog("    err count= " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                OutLog("      " + i.ToString() + ". port    = " + info.list[i].port.ToString());
                OutLog("         errcode = " + info.list[i].errcode.ToString());
                OutLog("         errtext = " + info.list[i].errtext);
            }
            OutLog("");
        }
    }
}
