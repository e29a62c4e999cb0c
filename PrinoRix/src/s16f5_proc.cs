/*
 * Handles an S16F5 process-job command by decoding and displaying it. The S16F6 acknowledge code
 * comes from formAckSet, and a code of 0 carries two sample errors. A decode failure answers with
 * code 0 and one error, code 5.
 */
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    /// <summary>
    /// S16F5 : PRJob Command Request
    /// </summary>
    class s16f5_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s16f5(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F5 : PRJob Command Requeset");
            DshPrjCmd prj_cmd = new DshPrjCmd();
            DshS16Rsp ack_prj;
            int err_cnt = 0;
            int ack_c16 = 0;

            int ei = prj_cmd.decode(ref smsg);
            if (ei == 0)
            {
                disp_prj_info.disp_DshPrjCmd(ref prj_cmd);
                ack_c16 = formAckSet.get_ack_data(graph_com_info.GRAPH_PRJ_CMD_REQ);
                if (ack_c16 == 0) 
                {
                    err_cnt = 2;
                }
                ack_prj = new DshS16Rsp(prj_cmd.prjid, ack_c16);
                for (int i = 0; i < err_cnt; i++)
                {
                    // Adds codes 1 and 2 with texts err_text-0 and err_text-1.
                    ack_prj.add_error(i + 1, "err_text-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S16F5 decode error");
                ack_c16 = 0;
                err_cnt = 1;
                // The prjid is read from prj_cmd even though decoding failed, so the reply carries
                // whatever decode left in it.
                ack_prj = new DshS16Rsp(prj_cmd.prjid, ack_c16);
                ack_prj.add_error(5, "decode error");
            }
            DshS16F6Response rsp = new DshS16F6Response();
            rsp.response(trid, ref ack_prj);
        }
    }
}
