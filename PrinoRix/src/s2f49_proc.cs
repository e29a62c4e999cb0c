/*
 * Handles S2F49 enhanced remote commands: shows the decoded command and answers S2F50 with the ack
 * code from formAckSet.get_ack_data(6). A decode error answers 5 with no entries.
 */
using System;

namespace PrinoRix
{
  class s2f49_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s2f49(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog("  S2F49 : Enhanced Remote Command Received");

      DshEngClass.DshERCmd received = new DshEngClass.DshERCmd();
      DshEngClass.DshRCmdRsp ack_info;
      int result = 0;
      int ack_count = 0;

      int ei = received.decode(ref smsg);
      if (ei == 0)
      {
        disp_erc_info.disp_DshERCmd(ref received);
        result = formAckSet.get_ack_data(6);
        if(result != 0)
        {
          // A nonzero ack adds one entry per command item, with codes starting at 2: a
          // received.count of 2 gives codes 2 and 3.
          ack_count = received.count;
        }
        ack_info = new DshEngClass.DshRCmdRsp(result);
        if (ack_count > 0)
        {
          for (int i = 0; i < ack_count; i++)
          {
            string str = "?????";
            // An item with exactly one parameter is named by that parameter; any other parameter
            // count uses the item's cp_name.
            if (received.list[i].count == 1)
            {
              if (received.count > i)
              {
                str = received.list[i].para_list[0].name;
              }
              ack_info.add_ack(str, i+2);
            }
            else
            {
              if (received.count > i)
              {
                str = received.list[i].cp_name;
              }
              ack_info.add_ack(str, i+2);
            }
          }
        }
      }
      else
      {
        OutLog("  !! S2F49 decode error");
        result = 5;
        ack_info = new DshEngClass.DshRCmdRsp(result);
      }

      DshEngClass.DshS2F50Response res = new DshEngClass.DshS2F50Response();
      res.response(trid, ref ack_info);
    }
  }
}
