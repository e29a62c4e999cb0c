/*
 * Handles an S10F3 terminal message. It decodes and displays the message and passes its text to
 * the monitor window when one is open. It always answers S10F4, with ackc10 0 after a good decode
 * and 1 after a decode failure.
 */
using System;
using DshEngClass;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class s10f3_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s10f3(uint trid, ref DSHMSG smsg)
        {
            int ackc10 = 0;
            DshTermMsg tmsg = new DshTermMsg();

            int ei = tmsg.decode(ref smsg);
            if (ei == 0)
            {
                disp_DshTMsg.disp_DshTermMsg(ref tmsg);
                if (DshWpInfo.wp_monitor != null)
                {
                    // The ANSI copy is freed as soon as SendMessage returns, so the monitor window
                    // must use the text while handling WM_TERM_MSG and must not keep the pointer.
                    IntPtr ptr = Marshal.StringToCoTaskMemAnsi(tmsg.text);
                    WinAPI.SendMessage(DshWpInfo.wp_monitor.Handle, formMonitor.WM_TERM_MSG, ptr, 0);
                    Marshal.FreeCoTaskMem(ptr);
                }
            }
            else
            {
                OutLog("  !! S10F3 decode error");
                ackc10 = 1;
            }

            DshS10F4Response rsp = new DshS10F4Response();
	    rsp.response(trid, ackc10);
        }
    }
}
