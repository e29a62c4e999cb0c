/*
 * Handles S2F41 remote commands: the decoded command is shown, and S2F42 carries the ack code from
 * formAckSet.get_ack_data(3), or 1 on a decode error.
 */
using System;

namespace PrinoRix
{
  class s2f41_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s2f41(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {

      OutLog(" S2F41 : Remote Host Command Received");

      int result = 0;
      int ack_count = 0;

      // Decode Receive Message
      DshEngClass.DshRCmd info = new DshEngClass.DshRCmd();
      int ei = info.decode(ref smsg);
      if (ei >= 0)
      {
        disp_rc_info.disp_DshRCmd(ref info);
        result = formAckSet.get_ack_data(3);
        if (result != 0)
        {
          ack_count = 3;
        }
      }
      else
      {
        OutLog("  !! S2F41 decode error");
        result = 1;
      }

      // Secondary Message Sending
      DshEngClass.DshRCmdRsp ack_info = new DshEngClass.DshRCmdRsp(result);
      // Entries are added only for a nonzero ack, always three, coded 1 to 3. Names past
      // info.count become "?????", so with count 1 the entries are (name0,1), ("?????",2) and
      // ("?????",3).
      for (int i = 0; i < ack_count; i++)
      {
        string str = "?????";
        OutLog(" s2f41 count=" + info.count);
        if (info.count > i)
        {
          str = info.list[i].name;
        }
        ack_info.add_ack(str, i+1);
      }
      DshEngClass.DshS2F42Response s2f42_sender = new DshEngClass.DshS2F42Response();
      s2f42_sender.response(trid, ref ack_info);
    }
  }
}
