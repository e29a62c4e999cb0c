/*
 * Prints a trace definition and one trace data report to the main form's log. Each SVID is
 * resolved by building a DshSV from the definition's svid_list entry, reading its id and name, and
 * disposing it at once. Trace data values are laid out group by group and are turned into text by
 * DshLib from each value's format and size.
 */
using System.Windows.Forms;

using DshEngClass;

namespace PrinoRix
{
    class disp_trace_info
    {
        private static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        public static void disp_DshTrace(ref DshTrace info)
        {
            OutLog("----- DshTrace Class Information -----");
            OutLog("    traceid      = " + info.traceid);
            OutLog("    dsper        = " + info.dsper);
            OutLog("    total_sample = " + info.total_sample.ToString());
            OutLog("    group size   = " + info.group_size.ToString());
            OutLog("    svid_count   = " + info.svid_count.ToString());
            if(info.svid_count > 0)
            {
                DshSV sv;
                for(int i = 0; i < info.svid_count; i++)
                {
                    // A new DshSV is created for every entry and disposed right after its line is
                    // written.
                    sv = new DshSV(info.svid_list[i]);
                    OutLog("      " + i.ToString() + ". " + DshEngClass.DshLib.LeftPad(sv.id.ToString(), 5) + "  " + sv.name);
                    sv.Dispose();
                }
            }
        }
        public static void disp_DshTraceData(ref DshTraceData info)
        {
            OutLog("----- DshTraceData Class Information -----");
            OutLog("    traceid   = " + info.traceid);
            OutLog("    smpln     = " + info.sample_no.ToString());
            OutLog("    stime     = " + info.sample_time);
            DshSV sv;
            // cnt is only printed; the loops below are bounded by group_size and vid_count.
            int cnt = info.count;
            OutLog("    count     = " + cnt.ToString());
            // The group size comes from trace_class, the definition this data belongs to, so
            // trace_class must be set before this call.
            int gsz = info.trace_class.group_size;
            for (int i = 0; i < gsz; i++)
            {
                OutLog("     g-" + i.ToString());
                for (int j = 0; j < info.vid_count; j++)
                {
                    // Values are stored group by group, so with a vid_count of 3, group 1 and svid
                    // 2 give k = 1 * 3 + 2 = 5.
                    int k = i * info.vid_count + j;
                    // The name is taken from the definition's list by position j, so vid_count
                    // must not exceed the length of that list.
                    sv = new DshSV(info.trace_class.svid_list[j]);
                    OutLog("        " + j.ToString() + ". svid = " + sv.id.ToString() + "  " + sv.name);
                    string data;
                    // Each value's format and size fields tell how its raw value is rendered as
                    // text.
                    data = DshEngClass.DshLib.DshPtrToFmtDataString(info.list[k].value, info.list[k].format, info.list[k].size);
                    OutLog("           sval = " + data);
                    sv.Dispose();
                }
            }
        }
    }
}
