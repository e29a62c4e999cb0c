/*
 * Handles an S15F3 recipe name action by decoding and displaying it. No recipe is changed here.
 * The S15F4 acknowledge code comes from formAckSet, and a nonzero code carries two sample errors.
 * A decode failure answers with code 5 and one error.
 */
using System;
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s15f3_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s15f3(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S15F3 : Recipe Name Action Request");

            DshRecipeNameAction name_act = new DshRecipeNameAction();
            DshS15Rsp ack_rcp;

            int ack_c15 = 0;
            int err_cnt = 0; ;

            int ei = name_act.decode(ref smsg);

            if (ei == 0)
            {
                disp_rcp_info.disp_DshRecipeNameAction(ref name_act);
                ack_c15 = formAckSet.get_ack_data(graph_com_info.GRAPH_RCP_CREATE_REQ);
                if (ack_c15 != 0)
                {
                    err_cnt = 2;
                }
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    // For i of 0 and 1 this gives error codes 5 and 7; on the decode failure path
                    // only code 5 is added.
                    ack_rcp.add_error(i * 2 + 5, "errtext-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S15F3 decode error");
                ack_c15 = 5;
                err_cnt = 1;
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    ack_rcp.add_error(i * 2 + 5, "errtext-" + i.ToString());
                }
            }
            DshS15F4Response rsp = new DshS15F4Response();
            rsp.response(trid, ref ack_rcp);
        }
    }
}
