/*
 * Turns a DshCarAction into indented log lines: first the action, carrier id and attribute count,
 * then one block per attribute whose single printed field is chosen by its attr_index, with nested
 * loops for content maps and slot maps. Each line passes through OutLog, which adds the newline.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class disp_car_act_info
    {
        /// <summary>
        /// Each string gets a trailing "\n" here, so callers pass bare text, and OutLog("") writes
        /// an empty separator line.
        /// </summary>
        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// Writes a carrier action and its attributes; attr_index chooses which field of each list
        /// entry holds the value.
        /// </summary>
        public static void disp_DshCarAction(ref DshEngClass.DshCarAction info)
        {
            OutLog("----- DshCarAction Class Information -----");
            OutLog("    action    = " + info.caction);
            OutLog("    carid     = " + info.carid);
            OutLog("    attr count= " + info.count.ToString());
            // The loop runs to info.count rather than to the array length, so list must hold at
            // least count entries.
            for (int j = 0; j < info.count; j++)
            {
                OutLog("      " + j.ToString() + ". attrid    = " + info.list[j].attrid);
                // Only one field is printed for each entry. For example, an entry with attr_index
                // 2 shows only its capacity, and objtype, objid and the other fields are skipped
                // even if they hold values.
                switch (info.list[j].attr_index)
                {
                    case 0:
                        OutLog("         objtype   = " + info.list[j].objtype);
                        break;
                    case 1:
                        OutLog("         objid     = " + info.list[j].objid);
                        break;
                    case 2:
                        OutLog("         capacity  = " + info.list[j].capacity.ToString());
                        break;
                    case 3:
                        OutLog("         access_status = " + info.list[j].access_status.ToString());
                        break;
                    case 4:
                        OutLog("         id_status = " + info.list[j].id_status.ToString());
                        break;
                    case 5:
                        OutLog("         contentnmap ");
                        OutLog("           count  = " + info.list[j].content_map.count.ToString());
                        // content_map.count bounds both lotid_list and subst_list, so index i
                        // pairs the i-th lot id with the i-th substrate id on two consecutive
                        // lines.
                        for (int i = 0; i < info.list[j].content_map.count; i++)
                        {
                            OutLog("             " + i.ToString() + ". lotid   = " + info.list[j].content_map.lotid_list[i]);
                            OutLog("                substid = " + info.list[j].content_map.subst_list[i]);
                        }
                        break;
                    case 6:
                        OutLog("         location  = " + info.list[j].location);
                        break;
                    case 7:
                        OutLog("         slotmap ");
                        OutLog("           count   = " + info.list[j].slot_map.count.ToString());
                        for (int i = 0; i < info.list[j].slot_map.count; i++)
                        {
                            // With slot_map.count 3 this prints slot ids numbered 0 to 2, and the
                            // slot id follows "=" with no space.
                            OutLog("             " + i.ToString() + ". slotid   =" + info.list[j].slot_map.slotid_list[i].ToString());
                        }
                        break;
                    case 8:
                        OutLog("         map_status= " + info.list[j].map_status.ToString());
                        break;
                    case 9:
                        OutLog("         subst count= " + info.list[j].subst_count.ToString());
                        break;
                    case 10:
                        OutLog("         usage     = " + info.list[j].usage);
                        // An attr_index outside 0 to 10 prints only the attrid line.
                        break;
                    }   //*    switch (info.list[j].attr_index)
                }       // for (int j = 0; j < info.count; j++)
            // The empty line separates this carrier action dump from the next output in the log.
            OutLog("");
        }
    }
}
