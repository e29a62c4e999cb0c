/*
 * Handles an S15F17 recipe retrieve by decoding and displaying the request, then sending an S15F18
 * reply. The requested recipe is only displayed; it does not shape the reply contents. The reply
 * is marked OP_YES on both paths.
 */
using DshEngClass;
using ValreTec;
using System.Windows.Forms;
using DshFormLib;

namespace PrinoRix
{
    class s15f17_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        /// <summary>
        /// Answers a recipe retrieve with the fixed name "rcp_body" and a status of 0 when
        /// decoding works and 5 when it fails.
        /// </summary>
        static public void s15f17(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S15F17 : Recipe Retrieve Request");

            int status = 0;
            int err_cnt = 0;

            DshRcpS15F18Rsp rcp_rec_dt;

            DshRecipeRetrieve rcp_retr = new DshRecipeRetrieve();
            int decode_ei = rcp_retr.decode(ref smsg);

            // After a good decode err_cnt stays 0, so the loop below adds no errors.
            if (decode_ei == 0)
            {
                disp_rcp_info.disp_DshRecipeRetrieve(ref rcp_retr);
                rcp_rec_dt = new DshRcpS15F18Rsp();
                rcp_rec_dt.set_init_info(WinAPI.OP_YES, // OP_YES / OP_NO
                                           "rcp_body",				// file name
                                           status);				// status(sync mode:0)
                for (int i = 0; i < err_cnt; i++)
                {
                    rcp_rec_dt.add_err(i + 2, "err_text-" + i.ToString());
                }
            }
            else
            {
                // The status sent in the reply is 5, and one error is attached with code 2 and
                // text err_text-0. Unlike the other handlers, no decode error is logged here.
                status = 5;
                err_cnt = 1;
                rcp_rec_dt = new DshRcpS15F18Rsp();
                rcp_rec_dt.set_init_info(WinAPI.OP_YES, // OP_YES / OP_NO
                                       "rcp_body",				// file name
                                       status);				// status(sync mode:0)
                for (int i = 0; i < err_cnt; i++)
                {
                    rcp_rec_dt.add_err(i + 2, "err_text-" + i.ToString());
                }
            }
            DshS15F18Response rsp = new DshS15F18Response();
            // The reply goes out on both paths, using whichever DshRcpS15F18Rsp was built above.
            rsp.response(trid, ref rcp_rec_dt);
        }
    }
}
