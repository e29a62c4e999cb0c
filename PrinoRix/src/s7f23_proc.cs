/*
 * Handles S7F23 formatted process programs: a decoded program is stored with set() and shown, and
 * S7F24 answers the code from formAckSet.get_ack_data(13), or 1 on a decode error.
 */
using System;

namespace PrinoRix
{
  class s7f23_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s7f23(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog (" S7F23 : Formatted Process Program Send " );

      DshEngClass.DshFPP info = new DshEngClass.DshFPP();
      int ack = 0;
     
      // Decode Receive Message
      int ei = info.decode(ref smsg);
      if (ei == 0)
      {
        ei = info.set();
        // The set() result is only logged; the ack does not depend on it.
        OutLog ("  fpp_class.set() ei=" + ei);
        disp_fpp_info.disp_DshFPP(ref info);

        // SET UP AUTOMATIC RESPONSE DATA
        // ACK
        ack = formAckSet.get_ack_data(13);
      }
      else
      {
        ack = 1;
      }

      // Secondary Message Sending
      DshEngClass.DshS7F24Response s7f24_sender = new DshEngClass.DshS7F24Response();
      s7f24_sender.response(trid, ack);
    }
  }
}
