using System;

namespace PrinoRix
{
  class s2f45_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    /// <summary>
    /// Define Variable Limit Attributes. The limits are shown and, when the code of formAckSet row
    /// 5 is 0, set in the engine; S2F46 answers that code as VLAACK (1 on a decode or set error).
    /// </summary>
    public static void s2f45(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog("  S2F45 : Define Variable Limit Attributes");

      int result = 0;

      DshEngClass.DshLimitList list_class = new DshEngClass.DshLimitList();
      int ei = list_class.decode(ref smsg);
      if (ei == 0)
      {
        disp_limit_info.disp_DshLimitList(ref list_class);

        result = formAckSet.get_ack_data(5);
        if (result == 0)
        {
          for (int i = 0; i < list_class.count; i++)
          {
            DshEngClass.DshLimit limit = list_class.list[i];
            ei = limit.set();
            if (ei < 0)
            {
              OutLog("  !! S2F45 limit set error vid=" + limit.vid.ToString() + " ei=" + ei.ToString());
              result = 1;
            }
          }
        }
      }
      else
      {
        OutLog("  !! S2F45 decode error");
        result = 1;
      }

      // Secondary Message Sending
      DshEngClass.DshLimitRspList rsp_class = new DshEngClass.DshLimitRspList(result);
      DshEngClass.DshS2F46Response res = new DshEngClass.DshS2F46Response();
      res.response(trid, ref rsp_class);
    }
  }
}
