/*
 * Handles an S15F13 recipe create or update. After a good decode it stores the recipe and displays
 * it unless the process state is RCP_CREATING. It takes the acknowledge code from formAckSet and
 * sends S15F14. A nonzero code carries three sample errors, and a decode failure gives code 5 with
 * one. After the reply, code 0 in the RCP_CREATING state records the rcpid and sends EV_RCP_SET.
 */
using System;
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s15f13_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s15f13(uint trid, ref DSHMSG smsg)
        {
            string wk_rcpid = "";
            OutLog("  S15F13 : Create / Update Recipe Request");

            int ack_c15 = 0;
            int err_cnt = 0;

            DshS15Rsp ack_rcp;
            DshRecipe rcp = new DshRecipe();
            int ei = rcp.decode(ref smsg);
            if(ei == 0)
            {
                wk_rcpid = rcp.rcpid;
                // The result of set is not checked, so the acknowledge code depends only on
                // formAckSet.
                rcp.set();
                int current_st = DshWpInfo.get_proc_state();
                if (DshWpInfo.PROC_STATE_RCP_CREATING != current_st)
                {
                    disp_rcp_info.disp_DshRecipe(ref rcp);
                }
                ack_c15 = formAckSet.get_ack_data(graph_com_info.GRAPH_RCP_REQ);

                if (ack_c15 != 0)
                {
                    // Three errors are added with codes 2, 3 and 4 and texts err_text-0 to
                    // err_text-2.
                    err_cnt = 3;
                }
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    ack_rcp.add_error(i + 2, "err_text-" + i.ToString());
                }
            }
            else
            {
                // No decode error is logged here; the reply carries code 5 and one error, code 2
                // with err_text-0.
                ack_c15 = 5;
                err_cnt = 1;
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    ack_rcp.add_error(i + 2, "err_text-" + i.ToString());
                }
            }
            DshS15F14Response rsp = new DshS15F14Response();
            rsp.response(trid, ref ack_rcp);
            // This runs only after the reply is sent, and only when the code is 0, so a failed
            // decode never reaches the process.
            if (ack_c15 == 0)
            {
                int proc_st = DshWpInfo.get_proc_state();
                if (proc_st == DshWpInfo.PROC_STATE_RCP_CREATING)
                {
                    DshWpInfo.set_rcpid(wk_rcpid);
                    DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC,
                                                    DshWpInfo.EV_RCP_SET,
                                                    0, 0,
                                                    IntPtr.Zero,
                                                    IntPtr.Zero);

                }
            }
        }
    }
}
