using System;

using DshEngClass;
using PrinoRix;

namespace PrinoRix
{
    class disp_ce_info
    {
        //! @class disp_ce_info

        #region static Method

        static void OutLog(string str)
        {
            // Each log entry gets a trailing newline, so callers pass single lines without one.
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshCeContent(ref DshCeContent info)
        {
            //! @fn disp_DshCeContent
            //! @brief dispaly DshCeContent information
            //! @param[in] info DshCeContent class info

            int i, j;
            int itmp;

            OutLog("----- DshCeContent Class Information -----");
            // The DshCE object is built only to read its name and is disposed at the end of the
            // method.
            DshCE ce = new DshCE(info.ceid);    // not use, to get name
            OutLog("  ceid      = " + info.ceid.ToString() + "  " + ce.name);
            i = info.count;
            OutLog("  rp count  = " + i.ToString());
            if (i > 0)
            {
                // Each report in rp_list is shown with its own values, up to info.count reports.
                for (j = 0; j < i; j++)
                {
                    // One DshReport is made per report to get its name, and it is disposed inside
                    // the same loop pass.
                    DshReport rp = new DshReport(info.rp_list[j].rpid);
                    OutLog("  " + j.ToString() + ". rpid = " + info.rp_list[j].rpid.ToString() + "  " + rp.name);
                    itmp = info.rp_list[j].count;
                    OutLog("     v_count = " + itmp.ToString());
                    if (itmp > 0)
                    {
                        for (int k = 0; k < itmp; k++)
                        {
                            DshV_Value v_val = info.rp_list[j].v_list[k];
                            // The value index k is passed so the nested display numbers each entry
                            // from 0.
                            disp_DshV_Value(ref v_val, k);
                        }
                    }
                    rp.Dispose();
                }
            }

            ce.Dispose();   // not use, to get name
        }

        public static void disp_DshRpContent(ref DshRpContent info)
        {
            //! @fn disp_DshRpContent
            //! @brief dispaly DshRpConent information
            //! @param[in] info DshRpContent class info

            int i;
            int itmp;

            OutLog("----- DshRpContent Class Information-----");
            // This DshReport is used only for its name and is disposed at the end.
            DshReport rp = new DshReport(info.rpid);    // not use, to get name
            OutLog("  rpid      = " + info.rpid.ToString() + "  " + rp.name);
            i = info.count;
            OutLog("    v count   = " + i.ToString());
            if (i > 0)
            {
                for (int j = 0; j < i; j++)
                {
                    DshV_Value v_val = info.v_list[j];
                    disp_DshV_Value(ref v_val, j);
                }
            }

            rp.Dispose();   // not use, to get name
        }

        /// <summary>
        /// lvl is the nesting depth; each level adds four spaces of indent ahead of the base four.
        /// </summary>
        public static void disp_DshV_Value(ref DshV_Value info, int i, int lvl = 0)
        {
            //! @fn disp_DshV_Value
            //! @brief dispaly DshV_Value information
            //! @param[in] info DshV_Value class info

            DshV v = new DshV(info.vid);  // not use, to get name

            string tmp_disp = "";  // tmp display
            for (int q = 0; q < lvl; q++)
            {
                tmp_disp = "    " + tmp_disp;
            }
            OutLog(tmp_disp + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + v.name);
            OutLog(tmp_disp + "       format = " + info.format.ToString());
            OutLog(tmp_disp + "       size   = " + info.size.ToString());
            // Format 0 is a list. Its elements are shown by recursion one level deeper, and no
            // value string is printed for the list itself.
            if (info.format == 0)   // list type
            {
                int k, itmp;

                itmp= info.count;
                for (k = 0; k < itmp; k++)
                {
                    // Recursion depth follows how deeply the lists nest in the value.
                    disp_DshV_Value(ref info.v_L_list.list[k], k, lvl+1);
                }
            }
            else
            {
                String str;
                // Scalar values are turned into text from the raw pointer, using the format and
                // byte size.
                str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size);
                OutLog(tmp_disp + "       v value= " + str);
            }
            v.Dispose();   // not use, to get name
        }

        #endregion
    }
}
