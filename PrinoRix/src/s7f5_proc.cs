/*
 * Handles S7F5 process program requests: the ppid is decoded, get() loads that program, and S7F6
 * returns its ppid and ppbody.
 */
using System;

namespace PrinoRix
{
  class s7f5_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s7f5(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog (" S7F5 : Process Program Rcvd " );

      DshEngClass.DshPP info = new DshEngClass.DshPP();
      // Decode Receive Message
      int ei = info.decode_S7F5 (ref smsg );
      if (ei == 0)
      {
        OutLog ("----- S7F5 Information -----");
        OutLog ("    ppid   = " + info.ppid);
        info.get (info.ppid);
      }
      else
      {
        OutLog("  decode_S7F5() error");
      }

      // Secondary Message Sending
      DshEngClass.DshS7F6Response s7f6_sender = new DshEngClass.DshS7F6Response();
      // This reply is also sent after a decode failure, with the fields of the new object. Dispose
      // follows the reply.
      s7f6_sender.response(trid, info.ppid, info.ppbody);

      info.Dispose();
    }
  }
}
