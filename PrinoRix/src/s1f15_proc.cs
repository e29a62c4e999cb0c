/*
 * Handles an S1F15 offline request. It writes 0 to the SV_ControlState variable and records
 * control mode 0 in DshWpInfo. It tells the monitor window if one is open and answers S1F16 with
 * the code from formAckSet slot 0.
 */
using DshEngClass;

namespace PrinoRix
{
    class s1f15_proc
    {
	static public void s1f15(uint trid, ref DSHMSG smsg)
	{
        formMain.fm.OutLog(" S1F15 : Offline Request\n");
        int control_mode = 0;

        DshSV sv = new DshSV(eng_id.SV_ControlState);
        int ackc1 = sv.set_value(control_mode);
	// A failed write is only logged; the local mode change and the reply still go ahead.
	if (ackc1 < 0)
	    formMain.fm.OutLog("  !! SV_ControlState change fail. ei=" + ackc1.ToString()); 
	sv.Dispose();
	DshWpInfo.set_control_mode(control_mode);
        if(DshWpInfo.wp_monitor != null)
        {
            WinAPI.SendMessage(DshWpInfo.wp_monitor.Handle, formMonitor.WM_CONTROL_MODE, control_mode, 0);
        }

        int ack = formAckSet.get_ack_data(0);
        DshS1F16Response rsp = new DshS1F16Response();
	rsp.response(trid, ack);
	}
    }
}
