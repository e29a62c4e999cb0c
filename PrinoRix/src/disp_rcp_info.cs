/*
 * Logs recipe objects and S15 replies: a DshRecipe with its attributes, name-action, rename and
 * retrieve requests, the general DshS15Rsp, and the S15F18 reply. disp_attr_list prints any
 * attribute array; disp_DshRcpS15F18Rsp calls it for the main section and again for each entry in
 * secnm_list. Attribute values are rendered by DshPtrToFmtDataString from each value's pointer,
 * format and size.
 */
using DshEngClass;

namespace PrinoRix
{
    class disp_rcp_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshRecipe(ref DshEngClass.DshRecipe info)
        {
            OutLog("----- Class DshRecipe - recipe_info() -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    name      = " + info.name);
            OutLog("    rcpbody   = " + info.rcpbody);
            OutLog("    state     = " + info.state.ToString());
            OutLog("    attr_count= " + info.attr_count.ToString());
            // attr_count bounds the loop, so it must not exceed attr_list.
            for (int i = 0; i < info.attr_count; i++)
            {
                OutLog("     " + i.ToString() + ". attr name  = " + info.attr_list[i].name);
                string sout = DshEngClass.DshLib.DshPtrToFmtDataString(info.attr_list[i].value, info.attr_list[i].format,
                    info.attr_list[i].size);
                OutLog("        attr value = " + sout);
            }
            OutLog("");
        }

        public static void disp_DshRecipeNameAction(ref DshEngClass.DshRecipeNameAction info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    cmd       = " + info.cmd.ToString());
            OutLog("");
        }

        /// <summary>
        /// Prints the current id and the id it is to be renamed to.
        /// </summary>
        public static void disp_DshRecipeRename(ref DshEngClass.DshRecipeRename info)
        {
            OutLog("----- Class DshRecipenameAction -----");
            OutLog("    id        = " + info.rcpid);
            OutLog("    new id    = " + info.new_rcpid);
            OutLog("");
        }

        /// <summary>
        /// func selects the extra fields: 8 adds rmspace and 10 adds rcpstate and rcpver, while any
        /// other value prints only rmack and the errors. For example, func 10 gives the header
        /// "S15F10".
        /// </summary>
        public static void disp_DshS15Rsp(int func, ref DshEngClass.DshS15Rsp info)
        {
            OutLog("----- Class DshS15Rsp - S15F" + func.ToString() + " -----");
            if (func == 8)
            {
                OutLog("    rmspace   = " + info.rmspace.ToString());
            }
            if (func == 10)
            {
                OutLog("    rcpstate  = " + info.rcpstate.ToString());
                OutLog("    rcpver    = " + info.rcpver);
            }
            OutLog("    rmack     = " + info.rmack.ToString());
            OutLog("    err_count = " + info.count.ToString());
            int cnt = info.count;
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

        public static void disp_DshRecipeRetrieve(ref DshEngClass.DshRecipeRetrieve info)
        {
            OutLog("----- DshRcpRetrieve Class Information -----");
            OutLog("    id      = " + info.rcpid);
            OutLog("    seccode = " + info.seccode.ToString());
            OutLog("");
        }

        public static void disp_DshRcpS15F18Rsp(ref DshEngClass.DshRcpS15F18Rsp info)
        {
            OutLog("----- Class DshRcpS15F18Rsp -----");
            // m_secnm may be null; in that case "(none)" is printed and no attribute block
            // follows.
            if (info.m_secnm != null)
            {
                OutLog("    RCPSECNM   = " + info.m_secnm.secnm);
                disp_attr_list(info.m_secnm.attr_count, info.m_secnm.attr_list);
            }
            else
            {
                OutLog("    RCPSECNM   = (none)");
            }
            OutLog("    rcpbody    = " + info.rcpbody);
            // s_count, not the array length, bounds the loop over secnm_list.
            OutLog("    secnm count= " + info.s_count.ToString());
            if (info.s_count > 0)
            {
                for (int i = 0; i < info.s_count; i++)
                {
                    OutLog("      " + i.ToString() + ". secnm = " + info.secnm_list[i].secnm);
                    disp_attr_list(info.secnm_list[i].attr_count, info.secnm_list[i].attr_list);
                }
            }
            OutLog("    rmack     = " + info.rmack.ToString());
            OutLog("    err_count = " + info.err_count.ToString());
            // The error list has its own err_count, separate from s_count.
            if (info.err_count > 0)
            {
                for (int i = 0; i < info.err_count; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.err_list[i].errcode.ToString());
                    OutLog("         errtext = " + info.err_list[i].errtext);
                }
            }
            OutLog("");
        }

        /// <summary>
        /// The count is passed separately from the array, and the array must hold at least count
        /// entries. A count of 0 returns right after the count line, and a negative count prints
        /// nothing further.
        /// </summary>
        public static void disp_attr_list(int count, DshEngClass.DshObjPara[] list)
        {
            OutLog("        attr count = " + count.ToString());
            if (count == 0) return;
            for (int i = 0; i < count; i++)
            {
                OutLog("          " + i.ToString() + ". attr name  = " + list[i].name);
                string sout = DshLib.DshPtrToFmtDataString(list[i].value, list[i].format, list[i].size);
                OutLog("             attr value = " + sout);
            }
        }
    }
}
