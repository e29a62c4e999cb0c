/*
 * Writes the contents of the native S3F35 and S3F36 structures to the main form's log as indented
 * text. Each list in these structures is an unmanaged array of pointers, so the code first copies
 * the given count of pointers into an IntPtr array with Marshal.Copy and then marshals each
 * pointer into a managed struct. disp_TS3F35_INFO prints the job action and pod id, then the
 * attribute list, then the remove entries with their own nested attribute lists, then the place
 * entries, and it hands every attribute to disp_attr_info. disp_attr_info reads attrdata in a
 * different way for each attr_index.
 */
using System.Runtime.InteropServices;
using System;
using System.Windows.Forms;

using DshEngClass;

namespace PrinoRix
{
    class disp_s3f35
    {
        /// <summary>
        /// Appends a newline to each line and writes through the static formMain.fm, which has to
        /// be set before any method here runs.
        /// </summary>
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_TS3F35_INFO(ref TS3F35_INFO info)
        {
            OutLog("*----- S3F35 Information ------");
            OutLog("    jobaction   = " + Marshal.PtrToStringAnsi(info.jobaction));
            OutLog("    podid       = " + Marshal.PtrToStringAnsi(info.podid));
            OutLog("    attr_count  = " + info.attr_count.ToString());
            // With a count of 0 the list pointer is never read and no array is allocated.
            if (info.attr_count > 0)
            {
                IntPtr[] ip1 = new IntPtr[info.attr_count];
                // Copies attr_count pointer-sized values, one pointer per attribute, and each
                // pointer is then marshalled on its own.
                Marshal.Copy(info.attr_list, ip1, 0, info.attr_count);
                for (int i = 0; i < info.attr_count; i++)
                {
                    TRTC_ATTR_INFO a_info = (TRTC_ATTR_INFO)Marshal.PtrToStructure(ip1[i], typeof(TRTC_ATTR_INFO));
                    disp_attr_info(ref a_info);
                }
            }

            OutLog("    remove count= " + info.remove_inst_count.ToString());
            if (info.remove_inst_count > 0)
            {
                IntPtr[] ip1 = new IntPtr[info.remove_inst_count];
                Marshal.Copy(info.remove_inst_list, ip1, 0, info.remove_inst_count);
                for (int i = 0; i < info.remove_inst_count; i++)
                {
                    // Each remove entry carries its own attribute list, which is walked with the
                    // same two steps through ip2.
                    TRTC_REMOVE_INST_INFO info1 = (TRTC_REMOVE_INST_INFO)Marshal.PtrToStructure(ip1[i], typeof(TRTC_REMOVE_INST_INFO));
                    OutLog("     " + i.ToString() + ". " + Marshal.PtrToStringAnsi(info1.ret_id));
                    OutLog("        " + Marshal.PtrToStringAnsi(info1.inst));
                    OutLog("        attr_count  = " + info1.attr_count.ToString());
                    if (info1.attr_count > 0)
                    {
                        IntPtr[] ip2 = new IntPtr[info1.attr_count];
                        Marshal.Copy(info1.attr_list, ip2, 0, info1.attr_count);
                        for (int j = 0; j < info1.attr_count; j++)
                        {
                            TRTC_ATTR_INFO a_info = (TRTC_ATTR_INFO)Marshal.PtrToStructure(ip2[j], typeof(TRTC_ATTR_INFO));
                            disp_attr_info(ref a_info);
                        }
                    }
                }
            }
            // For place entries only ret_id and inst are printed, and no attribute list is read.
            OutLog("    place_count  = " + info.place_inst_count.ToString());
            if (info.place_inst_count > 0)
            {
                IntPtr[] ip1 = new IntPtr[info.place_inst_count];
                Marshal.Copy(info.place_inst_list, ip1, 0, info.place_inst_count);
                for (int i = 0; i < info.place_inst_count; i++)
                {
                    TRTC_PLACE_INST_INFO info1 = (TRTC_PLACE_INST_INFO)Marshal.PtrToStructure(ip1[i], typeof(TRTC_PLACE_INST_INFO));
                    OutLog("     " + i.ToString() + ". " + Marshal.PtrToStringAnsi(info1.ret_id));
                    OutLog("        " + Marshal.PtrToStringAnsi(info1.inst));
                }
            }
        }

        public static void disp_attr_info(ref TRTC_ATTR_INFO info)
        {
            OutLog("      attrid   = " + Marshal.PtrToStringAnsi(info.attrid));
            // attr_index decides what attrdata is: a pointer to an ANSI string, the value itself
            // held in the pointer, or a pointer to a map structure.
            switch(info.attr_index)
            {
                case TRTC_ATTR_HOST_INFO.ADDR_OF_DEST:
                case TRTC_ATTR_HOST_INFO.ADDR_OF_SOURCE:
                case TRTC_ATTR_HOST_INFO.BCMD:
                    OutLog("      attrdata = " + Marshal.PtrToStringAnsi(info.attrdata));
                    break;
                case TRTC_ATTR_HOST_INFO.ADDR_OF_CARRIER:
                case TRTC_ATTR_HOST_INFO.ADDR_OF_SUBST:
                case TRTC_ATTR_HOST_INFO.EQUIPMENT_NO:
                case TRTC_ATTR_HOST_INFO.PRIORITY:
                case TRTC_ATTR_HOST_INFO.STATION_NO:
                    // Here the pointer holds the number itself, so a priority of 5 arrives as
                    // pointer value 5 and prints as 5.
                    OutLog("      attrdata = " + ((int)info.attrdata).ToString());
                    break;
                case TRTC_ATTR_HOST_INFO.CONTENT_MAP:
                    // A null map pointer leaves only the attrid line in the log.
                    if (info.attrdata == IntPtr.Zero)
                        break;
                    TPACT_CONTENTMAP c_map = (TPACT_CONTENTMAP)Marshal.PtrToStructure(info.attrdata, typeof(TPACT_CONTENTMAP));
                    OutLog("      attrdata - count = " + c_map.count);
                    // A count of 0 or less stops after the count line, before any array is sized
                    // from it.
                    if (c_map.count <= 0)
                        break;
                    IntPtr[] ip1 = new IntPtr[c_map.count];
                    // slotid is an array of string pointers, so a count of 2 copies two pointers
                    // and prints two slotid lines.
                    Marshal.Copy(c_map.slotid, ip1, 0, c_map.count);
                    for (int i = 0; i < c_map.count; i++)
                    {
                        OutLog("         slotid  = " + Marshal.PtrToStringAnsi(ip1[i]));
                    }
                    break;
                case TRTC_ATTR_HOST_INFO.SLOT_MAP:
                    if (info.attrdata == IntPtr.Zero)
                        break;
                    TPACT_SLOTMAP s_map = (TPACT_SLOTMAP)Marshal.PtrToStructure(info.attrdata, typeof(TPACT_SLOTMAP));
                    OutLog("      attrdata - count = " + s_map.count);
                    if (s_map.count <= 0)
                        break;
                    int[] iip1 = new int[s_map.count];
                    // slotmap holds the int values directly, so they are copied as ints with no
                    // second dereference.
                    Marshal.Copy(s_map.slotmap, iip1, 0, s_map.count);
                    for (int i = 0; i < s_map.count; i++)
                    {
                        OutLog("        slotmap = " + iip1[i].ToString());
                    }
                    break;
                default:
                    // Attribute indexes not listed above print a placeholder and no data.
                    OutLog("     ????");
                    break;
            }
        }

        /// <summary>
        /// Prints the acknowledge code and then each error entry, which is reached through a
        /// pointer array in the same way as the S3F35 lists.
        /// </summary>
        public static void disp_TS3F36_ERR_INFO(ref TS3F36_ERR_INFO info)
        {
            OutLog("----- S3F36 error information -----");
            OutLog("  rpmack = " + info.rpmack.ToString());
            OutLog("  count  = " + info.err_count.ToString());
            if (info.err_count > 0)
            {
                IntPtr[] ip1 = new IntPtr[info.err_count];
                Marshal.Copy(info.err_list, ip1, 0, info.err_count);
                for (int i = 0; i < info.err_count; i++)
                {
                    DshEngClass.TERR_INFO info1 = (TERR_INFO)Marshal.PtrToStructure(ip1[i], typeof(TERR_INFO));
                    OutLog("   " + i + ".  err_code = " + info1.errcode.ToString());
                    OutLog("       err_text = " + Marshal.PtrToStringAnsi(info1.errtext));
                }
            }
        }
    }
}
