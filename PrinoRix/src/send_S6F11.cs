using System;
using System.Windows.Forms;

namespace PrinoRix
{
  class send_S6F11
  {
    /// <summary>
    /// Timer length used while waiting for the host reply; the unit is whatever the timer takes.
    /// </summary>
    private const int RSP_TIMEOUT = 50000;

    /// <summary>
    /// 0 means waiting, 1 means the callback answered, and 2 means the wait timed out. The flag is
    /// shared, so only one send may wait at a time.
    /// </summary>
    private static int event_flag = 0;
    private static int result = 0;
    /// <summary>
    /// Number of the send now waiting, passed as upara, so a late callback of an earlier send is
    /// told apart; wait_timer is that send's timer.
    /// </summary>
    private static uint send_no = 0;
    private static int wait_timer;

    /// <summary>
    /// Held in a static field so the delegate stays alive while native code may still call it.
    /// </summary>
    private static DshEngClass.DshCallback.callback_s6f11 cback_s6f11 = new DshEngClass.DshCallback.callback_s6f11(callback_send_s6f11);

    public send_S6F11()
    {
    }
    // Slected event sending
    public static int send_s6f11(UInt32 ceid, UInt32 upara)
    {

      // Reset before sending so that a callback from an earlier send cannot count for this one.
      event_flag = 0;
      send_no++;

      DshEngClass.DshS6F11Send send_obj = new DshEngClass.DshS6F11Send(ceid);

      int timer_no = formMain.fm.dsh_timer.dsh_start_timer(RSP_TIMEOUT);

      // send () member function of DshEngClass.DshS6F11Send class
      wait_timer = timer_no;
      int ret = send_obj.send(ceid, cback_s6f11, send_no);

      // A negative send result is returned at once without waiting.
      if (ret >= 0)
      {
        // Stop thread processing and wait until event is sent from Timer or callback side

        formMain.fm.dsh_timer.wait_event(timer_no);
        // result: static variable related to result

        ret = result;

        //When Timer Timeout
        if (event_flag == 0)
        {
          // Marking the timeout makes a late callback skip setting the result.
          event_flag = 2;
          ret = -1;
        }
      }
      return ret;
    }

    // Callback process registered during send ()
    private static int callback_send_s6f11(int end_status, uint ceid, uint upara)
    {
      // Only the first answer to the send now waiting counts; a callback arriving after a timeout
      // changes nothing.
      if (event_flag == 0 && upara == send_no)
      {
        event_flag = 1;

        //Result setting
        result = end_status;

        //Timer Stop
        formMain.fm.dsh_timer.dsh_stop_timer(wait_timer);

        //Event transmission to stop Calling Class Thread Processing
        formMain.fm.dsh_timer.set_event(wait_timer);

        //result information print when success
        if (result == 0)
        {
          disp_send_result(end_status, ceid, upara);
        }

      }

      formMain.fm.OutLog("  ! send_s6f11 callback() end_status = " + end_status + "\r\n");

      return 0;
    }

    // disp result of a sended S6F11
    private static void disp_send_result(int end_status, uint ceid, uint upara)
    {
      formMain.fm.OutLog("  ! callback_send_S6f11() end_status = " + end_status + "\n");

      DshEngClass.DshCE ce = new DshEngClass.DshCE();
      ce.set_ceid(ceid);

      formMain.fm.OutLog("    ceid = " + ceid.ToString() + "  " + ce.name + "\n");

      // confirm Setting of Display information after event transfer
      if ((end_status == 0) && (formCE.disp_ce_mode == (int)(formMain.CE_CONTENT_KIND.CE_INOUT_BIT)))
      {
        DshEngClass.DshCeContent content_class = new DshEngClass.DshCeContent();
        int ret = ce.get_content(out content_class);
        if (ret == 0)
        {
          disp_ce_info.disp_DshCeContent(ref content_class);
        }

        content_class.Dispose();        // release
      }

      ce.Dispose();
      formMain.fm.OutLog("\n");

    }
  }
}
