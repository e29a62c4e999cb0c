/*
 * Handles S7F3 process programs: a decoded program is stored with set() and shown, and S7F4
 * answers the code from formAckSet.get_ack_data(12), or 1 on a decode error.
 */
using System;

namespace PrinoRix
{
  class s7f3_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s7f3(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog(" S7F3 : Process Program Rcvd ");

      DshEngClass.DshPP info = new DshEngClass.DshPP();
      int ack = 0;
      // Decode Receive Message
      int ei = info.decode(ref smsg);
      if (ei == 0)
      {
        ei = info.set();
        // The set() result is only logged, so a failing set() still yields the configured ack
        // code.
        OutLog("  pp_class.set() ei=" + ei);
        disp_pp_info.disp_DshPP(ref info);

        // SET UP AUTOMATIC RESPONSE DATA
        // ACK
        ack = formAckSet.get_ack_data(12);
      }
      else
      {
        ack = 1;
      }

      // Secondary Message Sending
      DshEngClass.DshS7F4Response s7f4_sender = new DshEngClass.DshS7F4Response();
      s7f4_sender.response(trid, ack);
    }
  }
}
