/*
 * Handles S7F25 formatted process program requests: the requested fppid is decoded, its program is
 * loaded with get(), and S7F26 is answered with that fppid.
 */
using System;

namespace PrinoRix
{
  class s7f25_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s7f25(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog (" S7F25 : Formatted Process Program Rcvd " );

      DshEngClass.DshFPP info = new DshEngClass.DshFPP();
      //Decode Receive Message
      int ei = info.decode_S7F25(ref smsg);
      if (ei == 0)
      {
        OutLog ("----- S7F25 Information -----");
        OutLog ("    fppid   = " + info.fppid);
        info.get(info.fppid);
      }
      else
      {
        OutLog("  decode_S7F25() error");
      }

      // Secondary Message Sending
      DshEngClass.DshS7F26Response s7f26_sender = new DshEngClass.DshS7F26Response();
      // The reply is also sent after a decode failure, using whatever fppid the new object holds.
      // Dispose comes only after the reply.
      s7f26_sender.response(trid, info.fppid);

      info.Dispose();
    }
  }
}
