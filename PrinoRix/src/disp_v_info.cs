/*
 * Writes readable dumps of engine variable objects to the main form's log. The four class dumps,
 * for constants, status, data and general variables, share one layout: a header, then an invalid
 * marker that ends the dump early, then name, format name and size. After those come the value,
 * nominal, max and min strings built from pointers, then units and a blank line. List-format
 * variables continue into disp_linked_var, which walks member ids recursively, creating and
 * disposing one DshV per id and indenting more at each level. The single-value dump prints the
 * numeric format code instead of a name, and it has no validity check or list handling.
 */
using System.Windows.Forms;

using DshEngClass;

namespace PrinoRix
{
    /// <summary>
    /// Log dumps for equipment constants, status and data variables, general variables and single
    /// values.
    /// </summary>
    class disp_v_info
    {
        /// <summary>
        /// Every dump line goes through this method, which appends a newline. It depends on the
        /// static formMain.fm being set before any dump is called.
        /// </summary>
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// The argument is passed by ref but only read; none of its fields are changed.
        /// </summary>
        public static void disp_DshEC(ref DshEngClass.DshEC info)
        {
            OutLog("----- DshEC Class Information -----");
            // An invalid variable prints only a marker; no value pointers are read.
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            // The format is shown by its name here, whereas disp_DshV_Value prints the raw numeric
            // code.
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            // Value, nominal, max and min are all formatted with the variable's own format and
            // size.
            string tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + tmp);
            OutLog("    units = " + info.units);
            OutLog("");
            // A list-format variable also prints its member variables, starting at nesting level
            // 0.
            if (info.format == HSMS.SECS2_FMT_LIST)
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Same layout and early return as the constant dump, applied to a status variable.
        /// </summary>
        public static void disp_DshSV(ref DshEngClass.DshSV info)
        {
            OutLog("----- DshSV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + tmp);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == HSMS.SECS2_FMT_LIST)
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Same layout and early return as the constant dump, applied to a data variable.
        /// </summary>
        public static void disp_DshDV(ref DshEngClass.DshDV info)
        {
            OutLog("----- DshDV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + tmp);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == HSMS.SECS2_FMT_LIST)
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Same layout again, for a general variable. This is also the type that disp_linked_var
        /// builds for each member id.
        /// </summary>
        public static void disp_DshV(ref DshEngClass.DshV info)
        {
            OutLog("----- DshV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            string tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + tmp);
            tmp = DshEngClass.DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + tmp);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == HSMS.SECS2_FMT_LIST)
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// No valid test is made here: the value pointer is formatted directly from the given
        /// format and size, and list members are not followed.
        /// </summary>
        public static void disp_DshV_Value(ref DshV_Value info)
        {
            OutLog("----- DshV_Value Class -----");
            OutLog("         id     = " + info.vid.ToString());
            OutLog("         format = " + info.format.ToString());
            OutLog("         size   = " + info.size.ToString());
            string data = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("         v value= " + data);
            OutLog("");
        }

        /// <summary>
        /// This is this class's own flag and is separate from the one in disp_ce_info. At 0 the
        /// nested dumps run, so list members are printed here by default.
        /// </summary>
        static int SKIP_LIST_VID = 0;
        /// <summary>
        /// Recursive dump of a variable list: each id is looked up, printed, and, when it is a list
        /// itself, its members follow one level deeper.
        /// </summary>
        public static void disp_linked_var(int v_count, uint[] v_list, int lvl)
        {
            // Setting this flag to 1 turns off every nested-list dump.
            if (SKIP_LIST_VID == 1) return;
            string data;
            // Six spaces is the indent at level 0.
            string blank = "      ";
            string indent;
            int i;
            // Indent grows two spaces per level, e.g. level 2 gives six plus four spaces.
            for (i = lvl, indent = blank; i > 0; i--) indent += "  ";
            // v_count sets the number of iterations, so v_list must hold at least that many ids. A
            // count of 0 prints nothing.
            for (i = 0; i < v_count; i++)
            {
                DshV info = new DshV(v_list[i]);
                if (info.valid == false)
                {
                    // An id that does not resolve still takes its list position, so later
                    // numbering is unchanged.
                    OutLog("       !! vid-" + i.ToString() + " : " + v_list[i].ToString() + " invalid id or vid not set");
                    info.Dispose();
                }
                else
                {
                    // The value column shows the member count for a list and the formatted data
                    // for any other format.
                    if (info.format == HSMS.SECS2_FMT_LIST)
                    {
                        // For a list only the member count is shown as the value; the members come
                        // from the recursion below.
                        data = info.list_vcount.ToString();
                    }
                    else
                    {
                        data = DshEngClass.DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
                    }
                    // i is the position within this list and restarts at 0 at every nesting level.
                    // The id printed is the one the DshV object reports.
                    OutLog(indent + i.ToString() + ". vid = " + info.id.ToString() + "  " + info.name);
                    OutLog(indent + "         value = " + data);
                }
                if (info.format == HSMS.SECS2_FMT_LIST)
                {
                    disp_linked_var(info.list_vcount, info.list_vid_list, lvl + 1);
                }
                // Disposed after the recursion, which still needs this variable's member list.
                info.Dispose();
            }
        }
    }
}
