/*
 * Handles an S2F23 trace setup: decodes the trace, shows it, stores it with set(), enables it when
 * it has samples, and answers S2F24 with an ack code, which is 1 on a decode or set error.
 */
using System;

namespace PrinoRix
{
  class s2f23_proc
  {
    public static void s2f23(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      formMain.fm.OutLog(" S2F23 : Trace Condition Received***\n");

      int result = 0;

      // Decode Receive Message
      DshEngClass.DshTrace info = new DshEngClass.DshTrace();
      int ei = info.decode(ref smsg);
      if (ei >= 0)
      {
        disp_trace_info.disp_DshTrace(ref info);
        ei = info.set();
        if (ei < 0)
        {
          formMain.fm.OutLog(" S2F23 : Trace data set error ");
          result = 1;
        }
        else
        {
          // A trace whose total_sample is 0 is stored but not enabled.
          if (info.total_sample != 0)
          {
            info.enable();
          }
          result = formAckSet.get_ack_data(2);
        }
      }
      else
      {
        formMain.fm.OutLog("!!!! S2F23 Decode Error");
        result = 1;
      }

      // Secondary Message Sending
      DshEngClass.DshS2F24Response s2f24_sender = new DshEngClass.DshS2F24Response();
      s2f24_sender.response(trid, result);

      // Dispose runs on every path, after the reply has been sent.
      info.Dispose();
    }
  }
}
