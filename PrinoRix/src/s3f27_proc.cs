/*
 * Handles S3F27 port access changes. The request is shown, and when the ack code from
 * formAckSet.get_ack_data(10) is 0, the new mode is written into the access-mode status variable
 * of each named port and the monitor window is told. S3F28 then carries the ack code with one
 * error entry when it is nonzero, or code 5 with one decode error.
 */
using System;

namespace PrinoRix
{
  class s3f27_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s3f27(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog(" S3F27 : Port  Access Change  Received");

      int result = 0;
      int err_count = 0;
      DshEngClass.DshPortAccessRsp err_info;

      DshEngClass.DshPortAccess received_tx = new DshEngClass.DshPortAccess();

      int ei = received_tx.decode(ref smsg);
      if (ei == 0)
      {
        disp_port.disp_DshPortAccess(ref received_tx);

        result = formAckSet.get_ack_data(10);
        if (result != 0)
        {
          err_count = 1;
        }
        // ACCESS MODE UPDATED
        if (result == 0)
        {
          int mode = received_tx.mode;
          DshEngClass.DshSV sv = new DshEngClass.DshSV();
          // An empty port list changes both ports; listed values 1 and 2 pick a port, and other
          // values are skipped. Because one DshSV is reused, each set_id must come before its
          // set_value.
          if (received_tx.count == 0) // update two lp s
          {
            sv.set_id(eng_id.SV_Access1ModeStatus);
            sv.set_value(mode);
            sv.set_id(eng_id.SV_Access2ModeStatus);
            sv.set_value(mode);
          }
          else
          {
            for (int i = 0; i < received_tx.count; i++)
            {
              if (received_tx.port_list[i] == 1)
              {
                sv.set_id(eng_id.SV_Access1ModeStatus);
                sv.set_value(mode);
              }
              else if (received_tx.port_list[i] == 2)
              {
                sv.set_id(eng_id.SV_Access2ModeStatus);
                sv.set_value(mode);
              }
            }
          }

          // The monitor window receives WM_ACCESS_MODE only while it exists.
          if (DshWpInfo.wp_monitor != null)
          {
            WinAPI.SendMessage(DshWpInfo.wp_monitor.Handle, formMonitor.WM_ACCESS_MODE, mode, 0);
          }
        }
        err_info = new DshEngClass.DshPortAccessRsp(result, err_count);

        for (int i = 0; i < err_count; i++)
        {
          // The error uses the first requested port, or 0 when the list is empty, with code 3
          // (i+3).
          int wk_port = 0;
          if (i < received_tx.count)
            wk_port = received_tx.port_list[i];
          err_info.add_error(wk_port, i + 3, "ErrText-" + i);
        }
      }
      else
      {
        result = 5;
        err_count = 1;
        err_info = new DshEngClass.DshPortAccessRsp(result, err_count);

        for (int i = 0; i < err_count; i++)
        {
          err_info.add_error(0, i + 3, "DecodeError");
        }
      }

      DshEngClass.DshS3F28Response s3f28_sender = new DshEngClass.DshS3F28Response();
      s3f28_sender.response(trid, ref err_info);
    }
  }
}
