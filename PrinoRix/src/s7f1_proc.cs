/*
 * Handles S7F1 process program inquiries: the decoded inquiry is shown and S7F2 answers 0, or 1
 * when decoding fails. No formAckSet code is used here.
 */
using System;

namespace PrinoRix
{
  class s7f1_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s7f1(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      int ack = 0;
      OutLog (" S7F1 : Process Program Inquire");

      // Decode Receive Message
      DshEngClass.DshPPI info = new DshEngClass.DshPPI();

      int ei = info.decode(ref smsg);
      if (ei == 0)
      {
        disp_pp_info.disp_DshPPI(ref info);
      }
      else
      {
        ack = 1;
      }
    
      // Secondary Message Sending
      DshEngClass.DshS7F2Response s7f2_sender = new DshEngClass.DshS7F2Response();
      s7f2_sender.response(trid, ack);
    }
  }
}
