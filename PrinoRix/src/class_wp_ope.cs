/*
 * Starts and stops three worker objects for loading, processing and unloading; they are held in
 * static fields along with a monitor form that is created once and then reused. start_WP signals
 * the main form, resets the end reservation, makes sure the monitor exists, sets the control and
 * access modes, starts the three workers in order, and then sends the first load request and sets
 * the load trigger. stop_WP stops each worker and then sends each one a stop request.
 */
using System;
using System.Threading;

namespace PrinoRix
{
    public class class_wp_ope
    {
        public static WpLoad f_WpLoad;
        public static WpProc f_WpProc;
        public static WpUnload f_WpUnload;
        public static formMonitor f_monitor;

        public static void start_WP(formMain fm, DshEngClass.DshEngine eng_class)
        {
            // Tells the main form that the three workers are idle before they start.
            IntPtr h_main = fm.Handle;
            WinAPI.SendMessage(h_main, formMain.WM_WP_LOAD, 0, 0);
            WinAPI.SendMessage(h_main, formMain.WM_WP_PROC, 0, 0);
            WinAPI.SendMessage(h_main, formMain.WM_WP_UNLOAD, 0, 0);
            DshWpInfo.reset_end_reservation();

            if (f_monitor == null)
            {
                f_monitor = new formMonitor();
                fm.set_form_prop(f_monitor);
                f_monitor.Show(fm);
                class_form_info.set_form_info(class_form_info.FX_WP, f_monitor);
            }
            // This must come after the monitor check, because it sends messages to
            // f_monitor.Handle.
            init_control_access();
            /*****
            ****** start WP
            *****/
            /***** load *****/
            f_WpLoad = new WpLoad();
            f_WpLoad.start_load();
            /***** proc *****/
            f_WpProc = new WpProc();
            f_WpProc.start_proc();
            /***** unload *****/
            f_WpUnload = new WpUnload();
            f_WpUnload.start_unload();
            /***** event *****/
            System.Threading.Thread.Sleep(10);
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, IntPtr.Zero, IntPtr.Zero);
            f_WpLoad.trigEvent.Set();
            return;
        }

        private static void init_control_access()
        {
            // Both control mode and access mode are set to 1. Each value is written to DshWpInfo,
            // to the state variables and to the monitor form, so the three agree.
            int mode = 1;

            DshWpInfo.set_control_mode(mode);

            DshEngClass.DshSV sv = new DshEngClass.DshSV(8235);  /*** ControlState 	 ***/
            sv.set_value(mode);

            WinAPI.SendMessage(f_monitor.Handle, formMonitor.WM_CONTROL_MODE, mode, 0);

            mode = 1;
            DshWpInfo.set_access_mode(mode);

            // One DshSV object is reused by switching its id, so the same value is written to both
            // access-status variables before the object is disposed.
            sv.set_id(eng_id.SV_Access1ModeStatus);
            sv.set_value(mode);
            sv.set_id(eng_id.SV_Access2ModeStatus);
            sv.set_value(mode);

            WinAPI.SendMessage(f_monitor.Handle, formMonitor.WM_ACCESS_MODE, mode, 0);

            sv.Dispose();
            return;
        }

        public static void stop_WP(formMain fm, DshEngClass.DshEngine eng_class)
        {
            // Only f_WpLoad is checked because start_WP assigns all three workers together.
            if (f_WpLoad != null)
            {
                f_WpLoad.stop_load();
                f_WpProc.stop_proc();
                f_WpUnload.stop_unload();

                // Sends REQ_STOP to the load, proc and unload workers after each one has been stopped.
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
            }
        }
    }
}
