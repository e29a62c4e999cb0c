/*
 * Handles an S16F15 multi process-job create. It decodes the request and displays each job in the
 * list. The acknowledge code comes from formAckSet, and a code of 0 carries five sample errors.
 * The reply is S16F16 and lists every job's prjid. A decode failure answers with code 0, a
 * four-space prjid and one error, code 5.
 */
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s16f15_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s16f15(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F15 : Multi PRJob Create");
            DshMultiPrj mprj_cmd = new DshMultiPrj();
            DshS16MultiPrjRsp ack_multi_prj;
            int err_cnt = 0;
            int ack_c16 = 0;

            int ei = mprj_cmd.decode(ref smsg);
            if (ei == 0)
            {
                OutLog("---- S16F15 - prj count = " + mprj_cmd.count.ToString() + "----");
                // With a count of 0 nothing is displayed, and the prjid loop below adds nothing.
                if (mprj_cmd.count > 0)
                {
                    for (int i = 0; i < mprj_cmd.count; i++)
                    {
                        disp_prj_info.disp_DshPrj(ref mprj_cmd.list[i]);
                    }
                }
                ack_c16 = formAckSet.get_ack_data(graph_com_info.GRAPH_MULTI_PRJ_REQ);
                if (ack_c16 == 0) 
                {
                    err_cnt = 5;
                }
                ack_multi_prj = new DshS16MultiPrjRsp(ack_c16);
                for (int i = 0; i < mprj_cmd.count; i++)
                {
                    // Appends each job's prjid with +=, in list order.
                    ack_multi_prj.prjid += mprj_cmd.list[i].prjid;
                }
                for (int i = 0; i < err_cnt; i++)
                {
                    // For i from 0 to 4 this adds codes 3 to 7.
                    ack_multi_prj.add_error(i + 3, "errtext-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S16F15 decode error");
                ack_c16 = 0;
                ack_multi_prj = new DshS16MultiPrjRsp(ack_c16);
                ack_multi_prj.prjid += "    ";
                ack_multi_prj.add_error(5, "Decode Error");
            }
            DshS16F16Response rsp = new DshS16F16Response();
            rsp.response(trid, ref ack_multi_prj);
        }
    }
}
