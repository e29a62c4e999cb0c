/*
 * Handles an S10F5 multi-block terminal message. It decodes and displays the message, then replies
 * S10F6 with ackc10 0, or 1 if decoding fails. Unlike S10F3, it passes nothing to the monitor
 * window.
 */
using DshEngClass;

namespace PrinoRix
{
    class s10f5_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s10f5(uint trid, ref DSHMSG smsg)
        {
            int ackc10 = 0;
            DshTermMultiMsg tmsg = new DshTermMultiMsg();

            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_DshTMsg.disp_DshTermMultiMsg(ref tmsg);
            }
            else
            {
                OutLog("  !! S10F5 decode error");
                ackc10 = 1;
            }

            DshS10F6Response rsp = new DshS10F6Response();
	    rsp.response(trid, ackc10);
        }
    }
}
