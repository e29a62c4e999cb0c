/*
 * Logs S14F19 reticle action requests and S14F20 replies that arrive as unmanaged structures.
 * sp_list and err_list point to arrays of pointers: Marshal.Copy pulls sp_count or err_count of
 * them into a managed IntPtr array, and Marshal.PtrToStructure builds each element. Each
 * TRACT_PARA goes to disp_TRACT_PARA, which decodes sp_val according to sp_index. Each TERR_INFO
 * goes to disp_err_info.disp_TERR_INFO, which numbers it from one.
 */
using System;
using DshEngClass;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class disp_s14f19
    {

        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_TRACT_INFO(ref DshEngClass.TRACT_INFO info)
        {
            OutLog("----- TRACT_INFO - S14F19 Reticle Action Information ----");
            OutLog("    opid      = " + info.opid.ToString());
            string str = "";
            str = Marshal.PtrToStringAnsi(info.objspec);
            OutLog("    objspec   = " + str);
            string sact = Marshal.PtrToStringAnsi(info.action);
            OutLog("    action    = " + sact);
            OutLog("    sp_count  = " + info.sp_count.ToString());
            // With a count of 0, sp_list is not read at all.
            if (info.sp_count > 0)
            {
                IntPtr[] ptr = new IntPtr[info.sp_count];
                // For example, sp_count 2 copies two pointer-sized entries from sp_list into
                // ptr[0] and ptr[1], and each of them addresses its own TRACT_PARA.
                Marshal.Copy(info.sp_list, ptr, 0, info.sp_count);
                for (int i = 0; i < info.sp_count; i++)
                {
                    DshEngClass.TRACT_PARA para1 =
                        (DshEngClass.TRACT_PARA)Marshal.PtrToStructure(ptr[i], typeof(DshEngClass.TRACT_PARA));
                    disp_TRACT_PARA(i, ref para1);
                }
            }
      }

        public static void disp_TRACT_PARA(int i, ref DshEngClass.TRACT_PARA para)
        {
            string str = "";
            str = Marshal.PtrToStringAnsi(para.sp_name);
            // The index is shown zero-based here as "i-0", whereas errors are shown one-based.
            OutLog("      i-" + i.ToString());
            OutLog("        sp_name   = " + str);
            // For string, code and ASCII types, sp_val points to ANSI text. For int, boolean and
            // float types, the pointer-sized field itself is cast to int, and on a 64-bit process
            // that cast throws OverflowException for values outside the int range. Any other type
            // prints only the name.
            switch (para.sp_index)
            {
                case DshEngClass.TRACT_PARA_TYPE.SPT_STRING:
                    string val = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + val);
                    break;
                case DshEngClass.TRACT_PARA_TYPE.SPT_INT:
                    int v = (int)para.sp_val;
                    OutLog("        sp_val    = " + v.ToString());
                    break;
                case DshEngClass.TRACT_PARA_TYPE.SPT_CODE:
                    string cd = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + cd);
                    break;
                case DshEngClass.TRACT_PARA_TYPE.SPT_ASCII:
                    string sv = Marshal.PtrToStringAnsi(para.sp_val);
                    OutLog("        sp_val    = " + sv);
                    break;
                case DshEngClass.TRACT_PARA_TYPE.SPT_BOOLEAN:
                    int bv = (int)para.sp_val;
                    OutLog("        sp_val    = " + bv.ToString());
                    break;
                case DshEngClass.TRACT_PARA_TYPE.SPT_FLOAT:
                    // The float case prints the same integer cast as SPT_INT.
                    OutLog("        sp_val    = " + ((int)para.sp_val).ToString());
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// The S14F20 reply prints svcack and linkid, then its parameters and errors, each list
        /// unpacked by the same pointer-array steps as the request.
        /// </summary>
        public static void disp_TRACT_ERR_INFO(ref DshEngClass.TRACT_ERR_INFO pinfo)
        {
            OutLog("----- TRACT_ERR_INFO - S14F20 Response Information -----");
            OutLog("    svcack    = " + pinfo.svcack.ToString());
            OutLog("    linkid    = " + pinfo.linkid.ToString());
            OutLog("    sp_count  = " + pinfo.sp_count.ToString());
            if (pinfo.sp_count > 0)
            {
                IntPtr[] ptr = new IntPtr[pinfo.sp_count];
                Marshal.Copy(pinfo.sp_list, ptr, 0, pinfo.sp_count);
                for (int i = 0; i < pinfo.sp_count; i++)
                {
                    TRACT_PARA para1 = (TRACT_PARA)Marshal.PtrToStructure(ptr[i], typeof(TRACT_PARA));
                    disp_TRACT_PARA(i, ref para1);
                }
            }
            OutLog("    err_count = " + pinfo.err_count.ToString());
            if (pinfo.err_count > 0)
            {
                IntPtr[] ptr = new IntPtr[pinfo.err_count];
                Marshal.Copy(pinfo.err_list, ptr, 0, pinfo.err_count);
                for (int i = 0; i < pinfo.err_count; i++)
                {
                    DshEngClass.TERR_INFO para1 = (DshEngClass.TERR_INFO)Marshal.PtrToStructure(ptr[i], typeof(TERR_INFO));
                    // The zero-based i is passed, and disp_TERR_INFO adds one before printing.
                    disp_err_info.disp_TERR_INFO(i, ref para1);
                }
            }
        }

    }
}
