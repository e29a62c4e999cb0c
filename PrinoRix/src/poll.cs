/*
 * Passes incoming SECS messages from the engine's poll callback to a dedicated worker thread for
 * handling. poll_event_handler copies the engine's DSHMSG and its body into unmanaged CoTaskMem
 * blocks. It wraps them with the transaction id in a POLL_MSG and queues the pointer in the static
 * mlist. poll_thread takes those pointers off the list, reads the structs back, and routes each
 * message by stream and function to its sNfM_proc handler. It then frees all three blocks.
 * start_poll launches the worker; stop_poll only sets the flag that the loop checks between
 * messages.
 */
using System;
using DshEngClass;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Threading;

namespace PrinoRix
{
    public class poll
    {
        /// <summary>
        /// Taken from the static formMain.fm when the object is built, so the main form must exist
        /// before a poll is constructed.
        /// </summary>
        public formMain fm;
        private Thread thread;
        /// <summary>
        /// The handoff queue between poll_event_handler, which puts, and poll_thread, which gets.
        /// Each entry is a pointer to a CoTaskMem block holding a POLL_MSG.
        /// </summary>
        public static DshList mlist = new DshList(128);
        /// <summary>
        /// 0 keeps poll_thread looping and 1 ends it. It is static, so every poll instance shares
        /// one flag.
        /// </summary>
        private static int abort_flag = 0;
        /// <summary>
        /// Kept in a static field so the delegate stays reachable for as long as the type is
        /// loaded.
        /// </summary>
        public static DshCallback.DshMsgPollEventHandler poll_event =
            new DshCallback.DshMsgPollEventHandler(poll_event_handler);

        /// <summary>
        /// Carries the transaction id and a pointer to a copied DSHMSG. It is marshalled into
        /// unmanaged memory so the whole message can travel through mlist as one IntPtr.
        /// </summary>
        public struct POLL_MSG
        {
            public uint trid;
            public IntPtr mmsg;
        } ;

        public poll()
        {
            fm = formMain.fm;
        }
        public void start_poll()
        {
            abort_flag = 0;
            thread = new Thread(poll_thread);
            thread.Start();
        }
        public void stop_poll()
        {
            // The worker sees this only after it finishes its current message or 10 ms sleep, and
            // nothing waits for the thread to end.
            abort_flag = 1;
        }
        /// <summary>
        /// Copies everything it needs out of the engine's message before returning, because the
        /// original may be freed at the end of this method.
        /// </summary>
        static private void poll_event_handler(uint trid, ref DSHMSG mmsg)
        {
            POLL_MSG pmsg = new POLL_MSG();
            // Allocates one block for the POLL_MSG and one for the DSHMSG copy; poll_thread frees
            // both once the message has been handled.
            IntPtr pmsg_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(pmsg));
            IntPtr mmsg_ptr = Marshal.AllocCoTaskMem(Marshal.SizeOf(mmsg));
            // This struct copy still points at the engine's buffer; the branch below replaces that
            // pointer with a private copy of the body.
            DSHMSG tmp_mmsg = mmsg;

            if (mmsg.length > 0)
            {
                // Allocates length + 1 bytes but copies only length bytes. For example, a 10-byte
                // body gets an 11-byte block with the last byte left unwritten.
                tmp_mmsg.buffer = Marshal.AllocCoTaskMem(mmsg.length + 1);
                WinAPI.CopyMemory(tmp_mmsg.buffer, mmsg.buffer, (uint)mmsg.length);
            }
            else
            {
                // A zero pointer marks a message without a body, so poll_thread skips freeing a
                // buffer for it.
                tmp_mmsg.buffer = IntPtr.Zero;
            }
            pmsg.trid = trid;
            // fDeleteOld is false because mmsg_ptr is freshly allocated and holds no earlier
            // structure to release.
            Marshal.StructureToPtr(tmp_mmsg, mmsg_ptr, false);
            pmsg.mmsg = mmsg_ptr;
            Marshal.StructureToPtr(pmsg, pmsg_ptr, false);
            // From here the consumer owns the POLL_MSG block, the DSHMSG block and the body copy.
            mlist.put(pmsg_ptr);

            // When msg_free_mode is false this handler releases the engine's message itself;
            // otherwise it leaves the message untouched.
            if (DshEngine.msg_free_mode == false)
            {
                DshLib.DshFreeMessage(ref mmsg);
            }
        }
        private void poll_thread()
        {
            while(abort_flag == 0)
            {
                IntPtr pmsg_ptr = mlist.get();

                // An empty list gives IntPtr.Zero, and the 10 ms sleep keeps the loop from
                // spinning.
                if (pmsg_ptr == IntPtr.Zero)
                {
                    Thread.Sleep(10);
                }
                else
                {
                    // Reads back the two structs stored by poll_event_handler, following the
                    // pointer in pmsg.mmsg to reach the DSHMSG copy.
                    POLL_MSG pmsg = (POLL_MSG)Marshal.PtrToStructure(pmsg_ptr, typeof(POLL_MSG));
                    DSHMSG mmsg = (DSHMSG)Marshal.PtrToStructure(pmsg.mmsg, typeof(DSHMSG));
                    // The handler runs on this worker thread and works on the copy, never on the
                    // engine's original message.
                    do_poll_msg_proc(pmsg.trid, ref mmsg);
                    // Frees the body copy first, then the DSHMSG block, then the POLL_MSG block,
                    // releasing all three allocations made per message.
                    if (mmsg.buffer != IntPtr.Zero)
                    {
                        Marshal.FreeCoTaskMem(mmsg.buffer);
                    }
                    Marshal.FreeCoTaskMem(pmsg.mmsg);
                    Marshal.FreeCoTaskMem(pmsg_ptr);
                }
            }
        }
        /// <summary>
        /// Routes by stream, then by function. For example, stream 2 function 41 goes to
        /// s2f41_proc.s2f41. Pairs with no case are dropped silently, and cases with only a break
        /// accept the message and do nothing.
        /// </summary>
        private void do_poll_msg_proc(uint trid, ref DSHMSG mmsg)
        {
            int st = mmsg.stream;
            int fn = mmsg.function;

            switch (st)
            {
                case 1:
                    switch (fn)
                    {
                        case 1: s1f1_proc.s1f1(trid, ref mmsg); break;
                        case 15: s1f15_proc.s1f15(trid, ref mmsg); break;
                        case 17: s1f17_proc.s1f17(trid, ref mmsg); break;
                        case 16: break; //message reply only recv
                    }
                    break;
                case 2:
                    switch (fn)
                    {
                        case 23: s2f23_proc.s2f23(trid, ref mmsg); break;
                        case 41: s2f41_proc.s2f41(trid, ref mmsg); break;
                        case 42: break;//message reply only recv
                        case 43: s2f43_proc.s2f43(trid, ref mmsg); break;
                        case 44: break;//message reply only recv
                        case 45: s2f45_proc.s2f45(trid, ref mmsg); break;
                        case 49: s2f49_proc.s2f49(trid, ref mmsg); break;

                    }
                    break;
                case 3:
                    switch (fn)
                    {
                        case 17: s3f17_proc.s3f17(trid, ref mmsg); break;
                        case 23: s3f23_proc.s3f23(trid, ref mmsg); break;
                        case 24: break; //message reply only recv
                        case 25: s3f25_proc.s3f25(trid, ref mmsg); break;
                        case 26: break; //message reply only recv
                        case 27: s3f27_proc.s3f27(trid, ref mmsg); break;
                        case 35: break; //message reply only recv
                    }
                    break;
                case 5:
                    switch (fn)
                    {
                        case 1: break; //message reply only recv
                    }
                    break;
                case 6:
                    switch (fn)
                    {
                        case 1: break; //message reply only recv
                        case 11: break; //message reply only recv
                    }
                    break;
                case 7:
                    switch (fn)
                    {
                        case 1: s7f1_proc.s7f1(trid, ref mmsg); break;
                        case 2: break; //message reply only recv
                        case 3: s7f3_proc.s7f3(trid, ref mmsg); break;
                        case 4: break; //message reply only recv
                        case 5: s7f5_proc.s7f5(trid, ref mmsg); break;
                        case 23: s7f23_proc.s7f23(trid, ref mmsg); break;
                        case 24: break; //message reply only recv
                        case 25: s7f25_proc.s7f25(trid, ref mmsg); break;
                    }
                    break;
                case 10:
                    switch (fn)
                    {
                        case 3: s10f3_proc.s10f3(trid, ref mmsg); break;
                        case 5: s10f5_proc.s10f5(trid, ref mmsg); break;
                    }
                    break;
                case 14:
                    switch (fn)
                    {
                        case 9: s14f9_proc.s14f9(trid, ref mmsg); break;
                        case 10: break; //message reply only recv
                        case 11: s14f11_proc.s14f11(trid, ref mmsg); break;
                        case 19: s14f19_proc.s14f19(trid, ref mmsg); break;
                    }
                    break;
                case 15:
                    switch (fn)
                    {
                        case 3: s15f3_proc.s15f3(trid, ref mmsg); break;
                        case 4: break; //message reply only recv
                        case 5: s15f5_proc.s15f5(trid, ref mmsg); break;
                        case 13: s15f13_proc.s15f13(trid, ref mmsg); break;
                        case 17: s15f17_proc.s15f17(trid, ref mmsg); break;
                    }
                    break;
                case 16:
                    switch (fn)
                    {
                        case 5: s16f5_proc.s16f5(trid, ref mmsg); break;
                        case 11: s16f11_proc.s16f11(trid, ref mmsg); break;
                        case 15: s16f15_proc.s16f15(trid, ref mmsg); break;
                        case 17: s16f17_proc.s16f17(trid, ref mmsg); break;
                        case 16: break; //message reply only recv
                        case 27: s16f27_proc.s16f27(trid, ref mmsg); break;
                    }
                    break;
            }
        }
        void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
    }
}
