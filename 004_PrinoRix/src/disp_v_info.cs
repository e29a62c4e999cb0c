using DshEngClass;
#pragma warning disable 219

namespace PrinoRix
{
    class disp_v_info
    {
        #region static method

        static void OutLog(string str)
        {
            // Appends a newline so each call writes one log line.
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// An invalid constant prints only the header and the invalid marker; nothing else is read
        /// from it.
        /// </summary>
        public static void disp_DshEC(ref DshEC info)
        {
            //! @fn disp_DshEC
            //! @brief dispaly DshEC infomation
            //! @param[in] info class infomation
            
            string str;

            OutLog("----- DshEC Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            // The value, nominal, max and min pointers are all read with the same format and size.
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str);
            str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str);
            str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str);
            str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str);
            OutLog("    units = " + info.units);
            OutLog("");
            // For list-type constants the member variables are listed from list_vcount and
            // list_vid_list.
            if (info.format == 0)   // LIST type
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Same layout as the constant display, applied to a status variable.
        /// </summary>
        public static void disp_DshSV(ref DshSV info)
        {
            //! @fn disp_DshSV
            //! @brief dispaly DshSV infomation
            //! @param[in] info class info

            string str;

            OutLog("----- DshSV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str);
            str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str);
            str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str);
            str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == 0)   // LIST type
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }

        /// <summary>
        /// Same layout as the constant display, applied to a data variable.
        /// </summary>
        public static void disp_DshDV(ref DshDV info)
        {
            //! @fn disp_DshDV
            //! @brief dispaly DshDV infomation
            //! @param[in] info class info

            string str;

            OutLog("----- DshDV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str);
            str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str);
            str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str);
            str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == 0)   // LIST type
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }

        }

        /// <summary>
        /// Same layout, applied to a variable looked up by its ID alone.
        /// </summary>
        public static void disp_DshV(ref DshV info)
        {
            //! @fn disp_DshV
            //! @brief dispaly DshV infomation
            //! @param[in] info class info

            string str;

            OutLog("----- DshV Class Information -----");
            if (info.valid == false)
            {
                OutLog("    !!  invalid");
                return;
            }
            OutLog("    vname = " + info.name);
            OutLog("    fmt   = " + HSMS.get_ic_name(info.format));
            OutLog("    size  = " + info.size.ToString());
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("    value = " + str);
            str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size);
            OutLog("    nominal " + str);
            str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size);
            OutLog("    max   = " + str);
            str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size);
            OutLog("    min   = " + str);
            OutLog("    units = " + info.units);
            OutLog("");
            if (info.format == 0)   // LIST type
            {
                disp_linked_var(info.list_vcount, info.list_vid_list, 0);
            }
        }
        /// <summary>
        /// Shows one value without a name lookup or list expansion, so a list value prints only its
        /// raw data line.
        /// </summary>
        public static void disp_DshV_Value(ref DshV_Value info)
        {
            //! @fn disp_DshV_Value
            //! @brief dispaly DshV_Value infomation
            //! @param[in] info class info

            string str;

            OutLog("----- DshV_Value Class -----");
            OutLog("         id     = " + info.vid.ToString());
            OutLog("         format = " + info.format.ToString());
            OutLog("         size   = " + info.size.ToString());
            str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
            OutLog("         v value= " + str);
            OutLog("");
        }

        /// <summary>
        /// Lists the variables named by v_list, recursing into list-type members. lvl adds two
        /// spaces of indent per level on top of the base six.
        /// </summary>
        public static void disp_linked_var(int v_count, uint[] v_list, int lvl)
        {

            string svalue;
            string tmp_disp = "      ";
            for (int q = lvl; q > 0; q--)
            {
                tmp_disp += "  ";
            }
            for (int i = 0; i < v_count; i++)
            {
                DshV v = new DshV(v_list[i]);
                // The first invalid ID stops the whole listing at this level. Later entries are
                // skipped, and any outer loop carries on with its next entry.
                if (v.valid == false)
                {
                    OutLog(" !! vid : " + v_list[i].ToString() + " invalid id");
                    v.Dispose();
                    return;
                }
                if (v.format == 0)
                {
                    // For a list-type variable the value column shows its member count instead of
                    // data.
                    svalue = v.list_vcount.ToString();  // LIST type case, list count
                }
                else
                {
                    svalue = DshLib.DshPtrToFmtDataString(v.value, v.format, v.size);
                }
                OutLog(tmp_disp + i.ToString() + ". vid = "+v.id.ToString()+"  "+v.name);
                OutLog(tmp_disp + "         value = " + svalue);
                if (v.format == 0)
                {
                    // Nested list members are shown one level deeper; each DshV is disposed after
                    // its members are shown.
                    disp_linked_var(v.list_vcount, v.list_vid_list, lvl+1);
                }
                v.Dispose();
            }
        }

    }

        #endregion
}
