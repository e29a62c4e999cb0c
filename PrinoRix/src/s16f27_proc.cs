/*
 * Handles an S16F27 control-job command by decoding and displaying it; nothing else acts on the
 * command here. The S16F28 acknowledge code comes from formAckSet, and a code of 0 carries a
 * single error, code 1 with errtext. A decode failure answers with code 0 and error code 5.
 */
using DshEngClass;
using ValreTec;

namespace PrinoRix
{
    class s16f27_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s16f27(uint trid, ref DSHMSG smsg)
        {
            OutLog("  S16F27 : Control Command Request");
            DshCjCmd cj_cmd = new DshCjCmd();

            DshS16F27Rsp ack_cj;
            int ack_c16 = 0;

            int ei = cj_cmd.decode(ref smsg);
            if (ei == 0)
            {
                disp_cj_info.disp_DshCjCmd(ref cj_cmd);
                ack_c16 = formAckSet.get_ack_data(25);
                if (ack_c16 == 0)
                {
                    ack_cj = new DshS16F27Rsp(ack_c16, 1, "errtext");
                }
                else
                {
                    // A nonzero acknowledge code is sent with no error attached.
                    ack_cj = new DshS16F27Rsp(ack_c16);
                }
            }
            else
            {
                OutLog("  !! S16F27 decode error");
                ack_c16 = 0;
                ack_cj = new DshS16F27Rsp(ack_c16, 5, "decode error");
            }
            DshS16F28Response rsp = new DshS16F28Response();
	    rsp.response(trid, ref ack_cj);
        }
    }
}
