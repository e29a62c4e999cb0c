/*
 * Decodes a received port action, shows it, and answers with S3F26 in every case. The reply code
 * comes from formAckSet row 9 on a good decode and is 5 on a bad one. The decoded action is only
 * displayed and never applied, and nothing is kept between calls.
 */
using System;

namespace PrinoRix
{
  class s3f25_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s3f25(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog("  S3F25 : Port  Action  Received");

      int result = 0;
      int err_count = 0;
      DshEngClass.DshPortActionRsp err_info;

      DshEngClass.DshPortAction received_tx = new DshEngClass.DshPortAction();

      int ei = received_tx.decode(ref smsg);
      if (ei == 0)
      {
        disp_port.disp_DshPortAction(ref received_tx);

        // Any code the operator sets is passed on as is, whatever the decoded action was.
        result = formAckSet.get_ack_data(9);
        if (result != 0)
        {
          // A nonzero operator code always gives exactly one error entry, numbered 3.
          err_count = 1;
        }
        err_info = new DshEngClass.DshPortActionRsp(result);
        for (int i = 0; i < err_count; i++)
        {
          err_info.add_error(i + 3, "ErrText-" + i);
        }
      }
      else
      {
        OutLog("  !! S3F25 decode error");
        // A failed decode replies with code 5 and one "DecodeError" entry numbered 3.
        result = 5;
        err_count = 1;
        err_info = new DshEngClass.DshPortActionRsp(result);
        for (int i = 0; i < err_count; i++)
        {
          err_info.add_error(i + 3, "DecodeError");
        }
      }

      // Secondary Message Sending
      DshEngClass.DshS3F26Response s3f26_sender = new DshEngClass.DshS3F26Response();
      // The reply carries the trid that arrived with the primary message.
      s3f26_sender.response(trid, ref err_info);
    }
  }
}
