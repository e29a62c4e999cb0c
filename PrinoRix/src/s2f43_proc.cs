/*
 * Handles S2F43 spool setup: each decoded stream's function list is replaced in the spool engine
 * object, the result is shown, and S2F44 answers with the ack code from
 * formAckSet.get_ack_data(4). When that code is nonzero, every requested stream and its functions
 * are echoed back as error units. A decode failure answers 1 with no units.
 */
using System;

namespace PrinoRix
{
  class s2f43_proc
  {
    private static void OutLog(string str)
    {
      formMain.fm.OutLog(str + "\n");
    }
    public static void s2f43(UInt32 trid, ref DshEngClass.DSHMSG smsg)
    {
      OutLog("  S2F43 Reset Stream and Function(Spooling)");

      DshEngClass.DshSpool spool_class = new DshEngClass.DshSpool();

      int result = 0;

      DshEngClass.DshSpoolList list_class = new DshEngClass.DshSpoolList();
      DshEngClass.DshSpoolRsp err_class;

      int ei = list_class.decode(ref smsg);
      if (ei == 0)
      {
        for (int i = 0; i < list_class.count; i++)
        {
          int strm = list_class.list[i].stream;

          OutLog(" s2f43() s=" + strm);
          // Clearing before add_func makes the request replace the stream's functions rather than
          // extend them, and set(strm) then stores them. The spool is changed before the ack code
          // is read, so the change applies whatever that code is.
          spool_class.clear_stream(strm);
          for (int f_count = 0; f_count < list_class.list[i].count; f_count++)
          {
            spool_class.add_func(strm, list_class.list[i].func_list[f_count]);
          }
          spool_class.set(strm);
        }
        disp_spool.disp_DshSpool(ref spool_class);

        result = formAckSet.get_ack_data(4);

        //initialize ERROR CLASS
        err_class = new DshEngClass.DshSpoolRsp(result);

        //SET ERR CLASS
        if (result != 0)
        {
          if (list_class.count > 0)
          {
            for (int i = 0; i < list_class.count; i++)
            {
              DshEngClass.DshSpoolRspUnit unit = new DshEngClass.DshSpoolRspUnit();
              unit.strack = 1;
              unit.stream = list_class.list[i].stream;
              if (list_class.list[i].count > 0)
              {
                // With no functions, func_list stays unassigned and the copy loop below does
                // nothing.
                unit.func_list = new int[list_class.list[i].count];
              }
              for (int j = 0; j < list_class.list[i].count; j++)
              {
                unit.func_list[j] = list_class.list[i].func_list[j];
              }
              err_class.add(unit);
            }
          }
        }
      }
      else
      {
        result = 1;

        //initialize ERROR CLASS
        err_class = new DshEngClass.DshSpoolRsp(result);
      }

      //SET UP S2F44
      DshEngClass.DshS2F44Response res = new DshEngClass.DshS2F44Response();
      res.response(trid, ref err_class);
    }
  }
}
