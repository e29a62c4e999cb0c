/*
 * Handles an S14F9 control-job create. It decodes the job, stores it with set and displays it
 * unless the process state is CJ_CREATING. It replies S14F10 with the acknowledge code from
 * formAckSet. After the reply, an acknowledge of 0 in the CJ_CREATING state records the cjid and
 * sends EV_CJ_WAIT to the process.
 */
using System;
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s14f9_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s14f9(uint trid, ref DSHMSG smsg)
        {
            string wk_cjid = "";
            OutLog("  S14F9 : Create Object Request(Cj)");

            DshCj cj_info = new DshCj();
            DshS14Rsp ack_cj = new DshS14Rsp();
            DshS14F10Response rsp = new DshS14F10Response();

            int err_count = 0;
            int ack_c14 = 0;
            int ei;
            ei = cj_info.decode(ref smsg);
            OutLog("  S14F9 decode() ei=" + ei.ToString());
            if (ei == 0) 
            {
                // The cjid is saved here so it is still at hand after the reply, when the process
                // is told which job to wait on.
                wk_cjid = cj_info.cjid;
                // A failing set skips only the display; the acknowledge code still comes from
                // formAckSet.
                ei = cj_info.set();
		OutLog("  S14F9 req_class.set() = " + ei.ToString());
                if (ei == 0) 
                {
                    int proc_st = DshWpInfo.get_proc_state();
                    if (proc_st != DshWpInfo.PROC_STATE_CJ_CREATING)
                    {
                        disp_cj_info.disp_DshCj(ref cj_info);
                    }
                }
		ack_c14 = formAckSet.get_ack_data(graph_com_info.GRAPH_CJ_REQ);

                if (ack_c14 != 0) 
                {
                    // Five sample errors are attached with codes 1, 4, 7, 10 and 13.
                    err_count = 5;
                }
                ack_cj.init_set(cj_info, ack_c14);
		for (int i = 0; i < err_count; i++)
                {
                    ack_cj.add_error(i * 3 + 1, "errtext-" + i.ToString());
                }
            }
            else 
            {
                OutLog("  !! S14F9 decode error");
                // err_count is 0, so no errors are added. Because the code is nonzero, the process
                // notification after the reply is skipped.
                ack_c14 = 5;
		ack_cj.init_set(cj_info, ack_c14);
                for (int i = 0; i < err_count; i++) 
                {
                    ack_cj.add_error(i * 3 + 1, "errtext-" + i.ToString());
                }
            }
            rsp.response(trid, ref ack_cj);
            ack_cj.Dispose();
            // Runs after the reply so the host receives S14F10 before the process reacts. The
            // state is read again here instead of reusing the earlier reading.
            if (ack_c14 == 0)
            {
                int proc_st = DshWpInfo.get_proc_state();
                if (proc_st == DshWpInfo.PROC_STATE_CJ_CREATING)
                {
                    DshWpInfo.set_cjid(wk_cjid);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC,
                                                   DshWpInfo.EV_CJ_WAIT,
                                                   0, 0,
                                                   IntPtr.Zero,
                                                   IntPtr.Zero);

                }
            }
        }
    }
}
