/*
 * Handles an S15F5 recipe rename. It decodes and displays the request, then performs the rename
 * with do_rename. A failed rename sets the acknowledge code to 1; otherwise the code comes from
 * formAckSet. Any nonzero code carries three sample errors, and a decode failure answers with code
 * 5 and one error. The reply is S15F6.
 */
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s15f5_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s15f5(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S15F5 : Recipe Rename Request");

            DshRecipeRename rcp_ren = new DshRecipeRename();
            DshS15Rsp ack_rcp;
            DshS15F6Response rsp;

            int ack_c15 = 0;
            int err_cnt = 0;

            int ei = rcp_ren.decode(ref smsg);

            if (ei == 0)
            {
                disp_rcp_info.disp_DshRecipeRename(ref rcp_ren);

                ei = rcp_ren.do_rename();
                // A negative result from do_rename means the rename failed. Code 1 then replaces
                // the formAckSet value, and it still leads to the three errors below.
                if (ei < 0)
                {
                    ack_c15 = 1;
                }
                else
                {
                    ack_c15 = formAckSet.get_ack_data(graph_com_info.GRAPH_RCP_RENAME_REQ);
                }
                if(ack_c15 != 0)
                {
                    err_cnt = 3;
                }
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    // Adds codes 2, 3 and 4 with texts err_text-0 to err_text-2.
                    ack_rcp.add_error(i + 2, "err_text-" + i.ToString());
                }
            }
            else
            {
                OutLog("  !! S15F5 decode error");
                ack_c15 = 5;
                err_cnt = 1;
                ack_rcp = new DshS15Rsp(ack_c15);
                for (int i = 0; i < err_cnt; i++)
                {
                    // err_cnt is 1, so only code 2 with err_text-0 is attached.
                    ack_rcp.add_error(i + 2, "err_text-" + i.ToString());
                }
            }
                rsp = new DshS15F6Response();
                rsp.response(trid, ref ack_rcp);
        }
    }
}
