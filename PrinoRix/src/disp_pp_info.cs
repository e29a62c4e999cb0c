/*
 * Logs process program objects: a DshPP with id and body, a DshPPI with id and length, a
 * DshStrList of strings, and an unmanaged TPP_INFO. The managed types print their fields directly,
 * while TPP_INFO's ppid and ppbody are ANSI char pointers read through Marshal.PtrToStringAnsi.
 */
using System.Runtime.InteropServices;
using DshEngClass;

namespace PrinoRix
{
    class disp_pp_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshPP(ref DshEngClass.DshPP info)
        {
            OutLog("----- DshPP Class Infromation -----");
            OutLog("    ppid    = " + info.ppid);
            OutLog("    ppbody  = " + info.ppbody);
            OutLog("");
        }

        public static void disp_DshPPI(ref DshEngClass.DshPPI info)
        {
            OutLog("----- DshPPI Class Information -----");
            OutLog("    ppid   = " + info.id);
            OutLog("    length = " + info.length.ToString());
            OutLog("");
        }

        public static void disp_DshStrList(ref DshEngClass.DshStrList info)
        {
            OutLog("----- DshStrList Class Infromation -----");
            OutLog("    count   = " + info.count.ToString());
            // The loop runs to count rather than to the list's own length, so count must not
            // exceed the list.
            for (int i = 0; i < info.count; i++)
            {
                OutLog("      " + i.ToString() + ". " + info.list[i]);
            }
            OutLog("");
        }

        public static void disp_TPP_INFO(ref DshEngClass.TPP_INFO info)
        {
            OutLog("----- PP Information -----");
            // Marshal.PtrToStringAnsi returns null for a zero pointer, and concatenating null
            // leaves only the label.
            OutLog("   ppid   = " + Marshal.PtrToStringAnsi(info.ppid));
            OutLog("   ppbody = " + Marshal.PtrToStringAnsi(info.ppbody));
        }
   }
}
