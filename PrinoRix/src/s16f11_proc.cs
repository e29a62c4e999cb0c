/*
 * Handles an S16F11 process-job create. It decodes and stores the job, and displays it unless the
 * process state is PRJ_CREATING. It replies S16F12 with ynerr from formAckSet. Here a ynerr of 0
 * is the case that carries three sample errors. After the reply, only a ynerr of 1 in the
 * PRJ_CREATING state records the prjid and sends EV_PRJ_REQ.
 */
using System;
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s16f11_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s16f11(uint trid, ref DSHMSG smsg)
        {
            string wk_prjid = "";
            OutLog("  S16F11 : PRJob Create");
            DshPrj prj_cmd = new DshPrj();

            int ynerr = 0;
            int ack_err_cnt = 0;

            DshS16Rsp ack_prj;

            int ei = prj_cmd.decode(ref smsg);
            OutLog("  S16F11 decode ei=" + ei.ToString());
            if (ei == 0)
            {
                // The prjid is kept so it can be passed to the process after the reply has been
                // sent.
                wk_prjid = prj_cmd.prjid;
                ei = prj_cmd.set();
                OutLog("  S16F11 set ei=" + ei.ToString());
                if (ei == 0)
                {
                    int current_state = DshWpInfo.get_proc_state();
                    if (current_state != DshWpInfo.PROC_STATE_PRJ_CREATING)
                    {
                        disp_prj_info.disp_DshPrj(ref prj_cmd);
                    }
                    ynerr = formAckSet.get_ack_data(graph_com_info.GRAPH_PRJ_REQ);
                }
                else
                {
                    // A failing set forces ynerr to 0, the value that attaches the three errors
                    // below and skips the process notification.
                    ynerr = 0;
                }
                if (ynerr == 0)
                {
                    ack_err_cnt = 3;
                }
                ack_prj = new DshS16Rsp(prj_cmd.prjid, ynerr);
                for (int i = 0; i < ack_err_cnt; i++)
                {
                    // Adds codes 3, 4 and 5 with texts errtext-0 to errtext-2.
                    ack_prj.add_error(i + 3, "errtext-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S16F11 decode error");
                ynerr = 0;
                ack_err_cnt = 1;
                // Decoding gave no job id, so a four-space prjid is sent together with a single
                // error, code 5.
                ack_prj = new DshS16Rsp("    ", ynerr);
                ack_prj.add_error(5, "S16F11 decode error");
            }

            DshS16F12Response rsp = new DshS16F12Response();
            rsp.response(trid, ref ack_prj);

 
            // Only the value 1 triggers the notification; any other code returned by formAckSet
            // does not.
            if (ynerr == 1)
            {
                int current_state = DshWpInfo.get_proc_state();
                OutLog("  S16F11 st=" + current_state.ToString());
                if (current_state == DshWpInfo.PROC_STATE_PRJ_CREATING)
                {
                     DshWpInfo.set_prjid(wk_prjid);
                     DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC,
                                                    DshWpInfo.EV_PRJ_REQ,
                                                    0, 0,
                                                    IntPtr.Zero,
                                                    IntPtr.Zero);
                }
            }
        }
    }
}
