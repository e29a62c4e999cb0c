/*
 * Handles an S14F11 control-job delete. After a good decode it signals the process with EV_CJ_DEL
 * if the process state is CJ_DEL_READY. It then deletes the job by cjid and shows it. The S14F12
 * acknowledge code comes from formAckSet, and any nonzero code adds five sample errors. A decode
 * failure answers with code 5 and no errors.
 */
using System;
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s14f11_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s14f11(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S14F11 : Delete Object Request(Cj)");

            DshCj cj_para = new DshCj();
            DshS14Rsp ack_cj = new DshS14Rsp();
            DshS14F12Response rsp = new DshS14F12Response();

            int ack_c14 = 0;
            int err_cnt = 0;
            cj_para = new DshCj();
            int ei = cj_para.decode(ref smsg);
            if (ei == 0)		// SUCCESS
            {
                if (ei == 0)	// SUCCESS
                {
                    int proc_st = DshWpInfo.get_proc_state();
                    // The process event is sent before the delete call below, and only in the
                    // CJ_DEL_READY state; in other states the job is deleted without it.
                    if (proc_st == DshWpInfo.PROC_STATE_CJ_DEL_READY)
                    {
                        DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC,
                                                       DshWpInfo.EV_CJ_DEL,
                                                       0, 0,
                                                       IntPtr.Zero,
                                                       IntPtr.Zero);

                    }
                    cj_para.delete(cj_para.cjid);
                    disp_cj_info.disp_DshCj(ref cj_para);
                }

                ack_c14 = formAckSet.get_ack_data(graph_com_info.GRAPH_CJ_REQ);

                if (ack_c14 != 0)
                {
                    err_cnt = 5;
                }
                ack_cj.init_set(cj_para, ack_c14);
                for (int i = 0; i < err_cnt; i++)
                {
                    // With err_cnt 5 this adds codes 1, 4, 7, 10 and 13 with texts errtext-0 to
                    // errtext-4.
                    ack_cj.add_error(i * 3 + 1, "errtext-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S14F11 decode error");
                // err_cnt is still 0 here, so the loop adds no errors and the reply carries only
                // code 5.
                ack_c14 = 5;
                ack_cj.init_set(cj_para, ack_c14);
                for (int i = 0; i < err_cnt; i++)
                {
                    ack_cj.add_error(i * 3 + 1, "errtext-" + i.ToString());
                }
            }
            rsp.response(trid, ref ack_cj);
            // Disposed only after the response has been built from it and sent.
            ack_cj.Dispose();
        }
    }
}
