/*
 * Turns control job data and related S14 and S16F27 message contents into indented log lines.
 * disp_DshCj prints the job header, then walks attr_list up to attr_count and sends each attribute
 * to a helper chosen by attr_index: text lists, material out status or spec, pause events, process
 * control specs or project state lists. Each helper prints a count and loops over that many
 * entries. disp_DshS14Rsp, disp_DshCjCmd and disp_DshS16F27Rsp are standalone dumps. Every line
 * goes through OutLog, which appends the newline.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class disp_cj_info
    {
        /// <summary>
        /// A trailing "\n" is added to each string, so OutLog("") produces a blank line.
        /// </summary>
        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// Writes a control job and its attributes; attr_index chooses the field, and an unknown
        /// index prints only the attrid line.
        /// </summary>
        public static void disp_DshCj(ref DshEngClass.DshCj info)
        {

            OutLog("----- DshCj - Control Job Class Information");
            OutLog("    objspec    = " + info.objspec);
            OutLog("    objtype    = " + info.objtype);
            OutLog("    objid      = " + info.cjid);
            OutLog("    state      = " + info.state.ToString());
            // attr_count is read once into cnt, and attr_list must hold at least cnt entries
            // because the loop does not check the array length.
            int cnt = info.attr_count;
            OutLog("    attr_count = " + cnt.ToString());
            for (int i = 0; i < cnt; i++)
            {
                // The raw attr_index is logged as "x=". An entry that falls to default still shows
                // its index, for example "x=11" with nothing printed beneath it.
                OutLog("      " + i.ToString() + ". attrid  = " + info.attr_list[i].attrid + " x=" + info.attr_list[i].attr_index.ToString());
                switch (info.attr_list[i].attr_index)
                {
                    case 0:
                        OutLog("         objid   = " + info.attr_list[i].str_data);
                        break;
                    case 1:
                        // Cases 1 and 2 are printed the same way, as a text list, so only the
                        // attrid and x= values on the line above tell them apart.
                        disp_DshTextList(ref info.attr_list[i].text_list);
                        break;
                    case 2:
                        disp_DshTextList(ref info.attr_list[i].text_list);
                        break;
                    case 3:
                        OutLog("         plan    = " + info.attr_list[i].str_data);
                        break;
                    case 4:
                        // For cases 4, 5 and 7 the entry count comes from a separate field of the
                        // attribute (status_count, spec_count or proc_count). That count is passed
                        // alongside the array because the helper loops on it.
                        disp_DshMaterialOutStatus(info.attr_list[i].status_count, ref info.attr_list[i].mtrl_out_status);
                        break;
                    case 5:
                        disp_DshMaterialOutSpec(info.attr_list[i].spec_count, ref info.attr_list[i].mtrl_out_spec);
                        break;
                    case 6:
                        disp_DshPauseEvent(ref info.attr_list[i].pause_event);
                        break;
                    case 7:
                        disp_DshProcControlSpec(info.attr_list[i].proc_count, ref info.attr_list[i].proc_control_spec);
                        break;
                    case 8:
                        // num_data is printed as a plain number here, while case 10 turns the same
                        // field into True or False.
                        OutLog("         order mgmt   = " + info.attr_list[i].num_data.ToString());
                        break;
                    // Case 10 is listed before case 9, which has no effect on the switch.
                    case 10:
                        // Any nonzero num_data is printed as True.
                        if (info.attr_list[i].num_data == 0)
                        {
                            OutLog("         start method = False");
                        }
                        else
                        {
                            OutLog("         start method = True");
                        }
                        break;
                    case 9:
                        disp_DshPrjStateList(ref info.attr_list[i].prj_state_list);
                        break;
                    // Any index not listed above adds nothing beyond the attrid line.
                    default:
                        break;
                }
            }
        }

        public static void disp_DshPrjStateList(ref DshEngClass.DshPrjStateList info)
        {
            OutLog("         count   = " + info.count.ToString());
            // prj_list and state_list are read at the same index, so both must hold count entries.
            // For example, count 2 prints a prjid and state pair for index 0 and for index 1.
            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {
                    OutLog("           " + i.ToString() + ". prjid = " + info.prj_list[i]);
                    OutLog("              state  = " + info.state_list[i].ToString());
                }
            }
        }

        public static void disp_DshTextList(ref DshEngClass.DshTextList info)
        {
            // Each text entry is printed as it is, after its index.
            OutLog("         count   = " + info.count.ToString());
            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {
                    OutLog("           " + i.ToString() + ". " + info.text_list[i]);
                }
            }
        }

        public static void disp_DshMaterialOutStatus(int count, ref DshEngClass.DshMaterialOutStatus[] list)
        {
            OutLog("         count   = " + count.ToString());
            for (int i = 0; i < count; i++)
            {
                // Each status entry prints its status, then its carrier id, then that carrier's
                // slot ids one per line, bounded by car_slot.slot_count.
                OutLog("           " + i.ToString() + ". status    = " + list[i].status.ToString());
                OutLog("              carid     = " + list[i].car_slot.carid);
                OutLog("              slotcount = " + list[i].car_slot.slot_count.ToString());
                for (int j = 0; j < list[i].car_slot.slot_count; j++)
                {
                    OutLog("                " + j.ToString() + ". " + list[i].car_slot.slotid_list[j].ToString());
                }
            }
        }

        public static void disp_DshMaterialOutSpec(int count, ref DshEngClass.DshMaterialOutSpec[] list)
        {
            OutLog("         count   = " + count.ToString());
            for (int i = 0; i < count; i++)
            {
                OutLog("           " + i.ToString() + ".");
                // The source and destination carriers use the same layout, source first. Each is
                // bounded by its own slot_count, so the two slot lists can differ in length.
                OutLog("              src carid = " + list[i].src_car_slot.carid);
                OutLog("              slotcount = " + list[i].src_car_slot.slot_count.ToString());
                for (int j = 0; j < list[i].src_car_slot.slot_count; j++)
                {
                    OutLog("                " + j.ToString() + ". " + list[i].src_car_slot.slotid_list[j].ToString());
                }
                OutLog("              dst carid = " + list[i].dst_car_slot.carid);
                OutLog("              slotcount = " + list[i].dst_car_slot.slot_count.ToString());
                for (int j = 0; j < list[i].dst_car_slot.slot_count; j++)
                {
                    OutLog("                " + j.ToString() + ". " + list[i].dst_car_slot.slotid_list[j].ToString());
                }
            }
        }

        public static void disp_DshPauseEvent(ref DshEngClass.DshPauseEvent info)
        {
            OutLog("         count   = " + info.count.ToString());
            if (info.count > 0)
            {
                for (int i = 0; i < info.count; i++)
                {
                    // A DshCE is built from each event id only to look up its name. It is disposed
                    // before the next iteration.
                    DshEngClass.DshCE dc = new DshEngClass.DshCE(info.ceid_list[i]);
                    OutLog("           " + i.ToString() + ". " + info.ceid_list[i] + "  " + dc.name);
                    dc.Dispose();
                }
            }
        }

        public static void disp_DshProcControlSpec(int count, ref DshEngClass.DshProcControlSpec[] list)
        {
            OutLog("         count   = " + count.ToString());
            if (count > 0)
            {
                for (int i = 0; i < count; i++)
                {
                    OutLog("           " + i.ToString() + ". prjid =  " + list[i].prjobid);
                    // pcount first holds the control rule count and is then reused for the output
                    // rule count.
                    int pcount = list[i].control_rule_list.count;
                    OutLog("             control rule count = " + pcount.ToString());
                    for (int j = 0; j < pcount; j++)
                    {
                        DshEngClass.DshObjPara op = list[i].control_rule_list.control_list[j];
                        OutLog("              " + j.ToString() + ". name  = " + op.name);
                        // Control rule values are rendered from the value, format and size fields
                        // through DshPtrToFmtDataString.
                        string val = DshEngClass.DshLib.DshPtrToFmtDataString(op.value, op.format, op.size);
                        OutLog("                 value = " + val);
                    }
                    pcount = list[i].output_rule_list.count;
                    OutLog("             output rule count  = " + pcount.ToString());
                    for (int j = 0; j < pcount; j++)
                    {
                        DshEngClass.DshStatusPara sp = list[i].output_rule_list.output_list[j];
                        OutLog("              " + j.ToString() + ". material status = " + sp.status.ToString());
                        // Output rule values go through ptr_to_string with no size, unlike control
                        // rule values.
                        string val = DshEngClass.DshLib.ptr_to_string(sp.value, sp.format);
                        OutLog("                 value = " + val);
                    }
                }
            }
        }

        /// <summary>
        /// func goes only into the header line, to tell the S14 responses apart.
        /// </summary>
        public static void disp_DshS14Rsp(int func, ref DshEngClass.DshS14Rsp info)
        {
            // With func 2 the header reads "----- Class DshS14Rsp - S14F2 -----".
            OutLog("----- Class DshS14Rsp - S14F" + func.ToString() + " -----");
            OutLog("    objack    = " + info.objack.ToString());
            // The count printed as err_count is also the number of list entries read below, and
            // each entry carries an errcode and an errtext.
            OutLog("    err_count = " + info.count.ToString());
            int ecnt = info.count;
            if (ecnt > 0)
            {
                for (int i = 0; i < ecnt; i++)
                {
                    OutLog("      " + i.ToString() + ". errcode = " + info.list[i].errcode.ToString());
                    OutLog("         errtext = " + info.list[i].errtext);
                }
            }
            OutLog("");
        }

        public static void disp_DshCjCmd(ref DshEngClass.DshCjCmd info)
        {
            // This dump has no closing blank line, unlike the S14 and S16F27 response dumps.
            OutLog("----- Class DshCjCmd - S16F27 Information");
            OutLog("    cjid    = " + info.cjid);
            OutLog("    cmd     = " + info.cmd.ToString());
            // The parameter name and value are printed only when para_flag is set.
            if (info.para_flag)
            {
                OutLog("    cpname = " + info.obj_para.name);
                // The parameter value is formatted with the same call as control rule values,
                // using value, format and size.
                string val = DshEngClass.DshLib.DshPtrToFmtDataString(info.obj_para.value, info.obj_para.format, info.obj_para.size);
                OutLog("    cpval  = " + val);
            }
        }

        public static void disp_DshS16F27Rsp(ref DshEngClass.DshS16F27Rsp info)
        {
            OutLog("----- Class DshS16F27Rsp ------");
            // Any nonzero acka is printed as true.
            if (info.acka == 0)
            {
                OutLog("    acka      = false");
            }
            else
            {
                OutLog("    acka      = true");
            }
            // errcode and errtext are printed only when err_flag is set. Otherwise a single "(no
            // error)" line is written in their place.
            if (info.err_flag)
            {
                OutLog("    errcode = " + info.errcode.ToString());
                OutLog("    errtext = " + info.errtext);
            }
            else
            {
                OutLog("    (no error)");
            }
            // The closing blank line separates this response from the next log output.
            OutLog("");
        }
    }
}
