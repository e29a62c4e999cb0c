/*
 * Handles an S1F17 online request the same way, using control mode 1. It writes 1 to
 * SV_ControlState, records mode 1 in DshWpInfo and tells the monitor window if one is open. It
 * answers S1F18 with the code from formAckSet slot 1.
 */
using DshEngClass;

namespace PrinoRix
{
    //////////// S1F17/S1F18 /////////////////////
    class s1f17_proc
    {
	static public void s1f17(uint trid, ref DSHMSG smsg)
	{
        formMain.fm.OutLog(" S1F17 : Online Request\n");
        int control_mode = 1;

        DshSV sv = new DshSV(eng_id.SV_ControlState);
        int ackc1 = sv.set_value(control_mode);
	// A negative result from set_value is only logged; the local mode, the monitor message and the
	// reply still proceed.
	if (ackc1 < 0)
	    formMain.fm.OutLog("  !! SV_ControlState change fail. ei=" + ackc1.ToString()); 
	sv.Dispose();
	DshWpInfo.set_control_mode(control_mode);
        if(DshWpInfo.wp_monitor != null)
        {
            WinAPI.SendMessage(DshWpInfo.wp_monitor.Handle, formMonitor.WM_CONTROL_MODE, control_mode, 0);
        }
        int ack = formAckSet.get_ack_data(1);
        DshS1F18Response rsp = new DshS1F18Response();
	rsp.response(trid, ack);
	}
    }
}
