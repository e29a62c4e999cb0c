/*
 * Simulates the load-port side of an equipment program as a background worker fed by a message
 * queue. Other code posts messages with DshWpInfo.send_wp_msg. Each message is copied into
 * unmanaged memory, queued on the WpLoad, WpProc or WpUnload instance registered in DshWpInfo, and
 * that worker's AutoResetEvent is signalled. wp_func.wait_msg copies the message back and frees
 * that memory. WpLoad's thread runs a state machine that reports each loading step to the host
 * with S6F11 events and updates the main and monitor windows through SendMessage. DshWpInfo's
 * static fields hold the state that all workers and forms share.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Windows.Forms;
using System.Threading;

namespace PrinoRix
{
    /// <summary>
    /// Win32 imports from user32 and kernel32, plus the S15F18 answer constants.
    /// </summary>
    public class WinAPI
    {
        /// <summary>
        /// Four SendMessage overloads take the wParam and lParam as int or IntPtr in every
        /// combination, so callers can pass a number or a pointer to unmanaged memory in either
        /// slot without casting.
        /// </summary>
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, int lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, int lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, int wp, IntPtr lp);
        [DllImport("USER32.dll")]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        /// <summary>
        /// This overload passes the name as a raw array of single bytes instead of a marshalled
        /// managed string.
        /// </summary>
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, Boolean own, [MarshalAs(UnmanagedType.LPArray, ArraySubType = UnmanagedType.U1)] byte[] name);
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateMutex(IntPtr attr, Boolean own, string name);
        [DllImport("kernel32.dll")]
        public static extern IntPtr CreateEvent(int security, bool man_reset, bool init_state, IntPtr evt_name);
        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(IntPtr hevent);
        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(IntPtr hevent);
        [DllImport("kernel32.dll")]
        public static extern uint WaitForSingleObject(IntPtr h, UInt64 t);
        [DllImport("kernel32.dll")]
        public static extern void ReleaseMutex(IntPtr h);
        [DllImport("kernel32.dll")]
        public static extern Boolean CloseHandle(IntPtr h);
        [DllImport("kernel32.dll")]
        public static extern int GetLastError();
        [DllImport("Kernel32.Dll")]
        public static extern void CopyMemory(IntPtr outDest, IntPtr inSrc, UInt32 inNumOfBytes);

        // S15F18 の OP_YES / OP_NO
        public const int OP_YES = 1;
        public const int OP_NO = 0;
    };


    /// <summary>
    /// Static shared state used by the load, process, unload and monitor workers. Any thread can
    /// read or write these fields, so a value set by one worker is what another worker or form
    /// reads next.
    /// </summary>
    public class DshWpInfo
    {
        // State 値
        public const int SOPE_INACTIVE = (-1);
        /// <summary>
        /// The step values rise in the order a carrier moves through the equipment. set_SV_value
        /// compares them with &gt;= and &lt;=, so their numeric order matters and new steps must
        /// keep it.
        /// </summary>
        public const int SOPE_IDLE = 0;
        public const int SOPE_LOAD_START = 1;
        public const int SOPE_LOAD_END = 2;
        public const int SOPE_READ_CARID = 3;
        public const int SOPE_PORT_ASSOCIATED = 4;
        public const int SOPE_ID_VERIFY_END = 5;
        public const int SOPE_OPEN_FOUP = 6;
        public const int SOPE_READ_SLOTMAP = 7;
        public const int SOPE_SLOTMAP_VERIFY_END = 8;
        public const int SOPE_PPID_READY = 9;
        public const int SOPE_PRJ_READY = 10;
        public const int SOPE_CJ_READY = 11;
        public const int SOPE_PROC_START = 12;
        public const int SOPE_PROC_END = 13;
        public const int SOPE_PRJ_COMPLETE = 14;
        public const int SOPE_CJ_COMPLETE = 15;
        public const int SOPE_CJ_DELETE = 16;
        public const int SOPE_CLOSE_FOUP = 17;
        public const int SOPE_UNLOAD_START = 18;
        public const int SOPE_UNLOAD_END = 19;

        /// <summary>
        /// The idle states are set well above the step range 0 to 19, so a range check such as
        /// READ_CARID to UNLOAD_START never includes them.
        /// </summary>
        public const int SOPE_LOAD_IDLE = 100;
        public const int SOPE_PROC_IDLE = 101;
        public const int SOPE_UNLOAD_IDLE = 102;

        // WP属性
        public const int ATTR_LOAD = 1;
        /// <summary>
        /// Each value selects the target queue in send_wp_msg. Any other value matches none of its
        /// cases.
        /// </summary>
        public const int ATTR_PROC = 2;
        public const int ATTR_UNLOAD = 3;
        // メッセージ
        public const int REQ_MSG_START = 1;
        /// <summary>
        /// Each host message code is stream * 256 + function. For example, S1F15 gives 1 * 256 + 15
        /// = 271, and S16F11 gives 16 * 256 + 11 = 4107.
        /// </summary>
        public const int REQ_MSG_S1F15 = 271; /* select equipment constants */
        public const int REQ_MSG_S1F17 = 273; /* select user equipment constants */
        public const int REQ_MSG_S3F17 = 785; /* start process */
        public const int REQ_MSG_S3F23 = 791; /* material ready event */
        public const int REQ_MSG_S15F13 = 3853; /* recipe create */
        public const int REQ_MSG_S16F11 = 4107; /* process job create */
        public const int REQ_MSG_S14F9 = 3593; /* control job create */
        public const int REQ_MSG_S14F11 = 3595; /* control job delete */
        public const int RSP_MSG_S6F12 = 1547; /* event report ack */
        /// <summary>
        /// The internal requests start at 0x8000, above the host message codes shown here. The
        /// largest of those is 4107, so the two kinds of codes cannot collide in DSH_WP_MSG.code.
        /// </summary>
        public const int REQ_LOAD = 0x8000;
        public const int REQ_PROC = 0x8001;
        public const int REQ_UNLOAD = 0x8002;
        public const int REQ_STOP = 0xfffe;
        public const int REQ_ERR_STOP = 0xffff;
        // ホストメッセージから WP へ送るイベント (送り先 ATTR_PROC = Proc WP)
        public const int EV_RCP_SET = REQ_MSG_S15F13;
        /// <summary>
        /// The event codes reuse the host message codes, so a handler can forward a received
        /// message to the Proc worker without changing its code.
        /// </summary>
        public const int EV_PRJ_REQ = REQ_MSG_S16F11;
        public const int EV_CJ_WAIT = REQ_MSG_S14F9;
        public const int EV_CJ_DEL = REQ_MSG_S14F11;
        // Proc WP の状態 (WpProc, WpUnload)
        public enum DSH_STATE
        {
            /// <summary>
            /// Numbering starts at 1 and counts up, so PRJOB_CREATED is 3 and CJOB_COMPLETED is 8.
            /// The PROC_STATE constants below carry these same integers.
            /// </summary>
            DOSE_MAP_WAIT = 1,
            DOSE_MAP_READY,
            PRJOB_CREATED,
            CJOB_SELECTED,
            EXEC_COMPLETED,
            PRJOB_COMPLETED,
            PRJOB_DELETED,
            CJOB_COMPLETED,
            LOAD_UNLOCK_REQ,
            LOAD_UNLOCK_COMPLETED,
            CARRIER_COMPLETED
        };
        // 各イベントを待っている Proc WP の状態
        public const int PROC_STATE_RCP_CREATING = (int)DSH_STATE.DOSE_MAP_WAIT;
        /// <summary>
        /// Each constant names the Proc state that expects the matching EV_ event. For example,
        /// EV_PRJ_REQ is expected in state 2.
        /// </summary>
        public const int PROC_STATE_PRJ_CREATING = (int)DSH_STATE.DOSE_MAP_READY;
        public const int PROC_STATE_CJ_CREATING = (int)DSH_STATE.PRJOB_CREATED;
        public const int PROC_STATE_CJ_DEL_READY = (int)DSH_STATE.CJOB_COMPLETED;
        // 制御ジョブの状態 (SV 8230, E94)
        public enum DSH_CJOB_STATE
        {
            /// <summary>
            /// Only the values 0, 3 and 5 are listed. Any value from the equipment that is outside
            /// these has no name here.
            /// </summary>
            CJOB_QUEUED = 0,
            CJOB_EXECUTING = 3,
            CJOB_COMPLETED = 5
        };
        // WP構造体
        public static WpLoad wp_load;
        /// <summary>
        /// Each worker's constructor sets its own field here, and send_wp_msg uses these fields to
        /// find the worker's queue and event.
        /// </summary>
        public static WpProc wp_proc;
        public static WpUnload wp_unload;
        public static formMonitor wp_monitor;
        /// <summary>
        /// The count only ever goes up, through bump_wp_count, and is never reset here.
        /// </summary>
        public static int wp_complete_count;
        public static int wp_end_reservation;

        /// <summary>
        /// These IDs start as empty strings. WpLoad sets carid for each carrier it loads.
        /// </summary>
        public static string carid = "";
        public static string rcpid = "";
        public static string prjid = "";
        public static string cjid = "";
        public static int active_port = 1;

        /// <summary>
        /// These values are private and change only through their setters.
        /// </summary>
        private static int control_mode;
        private static int access_mode;

        // WPの進捗状態
        // ------ 個別WP管理 ------
        // load
        private static int load_state;
        // proc
        private static int proc_state;
        // unload
        private static int unload_state;

        // monitor
        private static int monitor_state;

        // メッセージで使用する構造体
        public struct DSH_WP_MSG
        {
            /// <summary>
            /// Every field is a plain int or IntPtr, so Marshal.SizeOf and StructureToPtr can copy
            /// the struct into unmanaged memory and back without extra marshalling rules.
            /// </summary>
            public int code;
            public int end_status;
            public int para1;
            public IntPtr para2;
            public IntPtr para3;
        };

        // Monitor情報
        public static IntPtr get_monitor_handle()
        {
            // wp_monitor must be assigned before this is called. WpLoad.start_load calls it to
            // save the window handle it posts to.
            return DshWpInfo.wp_monitor.Handle;

        }

        public static void bump_wp_count()
        {
            // The plain += is not atomic, so two threads calling this at once could lose a count.
            DshWpInfo.wp_complete_count += 1;

        }
        public static int get_wp_count()
        {
            return DshWpInfo.wp_complete_count;

        }

        // CARID
        public static void set_carid(string cid)
        {
            DshWpInfo.carid = cid;
        }
        public static string get_carid()
        {
            return DshWpInfo.carid;
        }

        // RCPID
        public static void set_rcpid(string rid)
        {
            DshWpInfo.rcpid = rid;
        }
        public static string get_rcpid()
        {
            return DshWpInfo.rcpid;
        }

        // PRJID
        public static void set_prjid(string pid)
        {
            DshWpInfo.prjid = pid;
        }
        public static string get_prjid()
        {
            return DshWpInfo.prjid;
        }

        // CJID
        public static void set_cjid(string cid)
        {
            DshWpInfo.cjid = cid;
        }
        public static string get_cjid()
        {
            return DshWpInfo.cjid;
        }

        // Port
        public static void set_port(int ptn)
        {
            DshWpInfo.active_port = ptn;
        }
        public static int get_port()
        {
            return DshWpInfo.active_port;
        }

        // End Reservation
        public static void reset_end_reservation()
        {
            // The reservation is a 0/1 flag.
            DshWpInfo.wp_end_reservation = 0;
        }
        public static void set_end_reservation()
        {
            DshWpInfo.wp_end_reservation = 1;
        }
        public static int get_end_reservation()
        {
            return DshWpInfo.wp_end_reservation;
        }


        // Control Mode
        public static void set_control_mode(int mode)
        {
            DshWpInfo.control_mode = mode;
        }
        public static int get_control_mode()
        {
            return DshWpInfo.control_mode;
        }
        // Access Mode
        public static void set_access_mode(int mode)
        {
            DshWpInfo.access_mode = mode;
        }
        public static int get_access_mode()
        {
            return DshWpInfo.access_mode;
        }

        public static void set_load_state(int st)
        {
            DshWpInfo.load_state = st;
        }
        public static void set_proc_state(int st)
        {
            DshWpInfo.proc_state = st;
        }
        public static void set_unload_state(int st)
        {
            DshWpInfo.unload_state = st;
        }
        public static void set_monitor_state(int st)
        {
            DshWpInfo.monitor_state = st;
        }

        public static int get_load_state()
        {
            return DshWpInfo.load_state;
        }
        public static int get_proc_state()
        {
            return DshWpInfo.proc_state;
        }
        public static int get_unload_state()
        {
            return DshWpInfo.unload_state;
        }
        public static int get_monitor_state()
        {
            return DshWpInfo.monitor_state;
        }
        public static void init_WP_state()
        {
            // All four workers start out SOPE_INACTIVE. The WpLoad send helpers check
            // get_monitor_state against this value and skip the window call while the monitor is
            // inactive.
            DshWpInfo.set_load_state(SOPE_INACTIVE);
            DshWpInfo.set_proc_state(SOPE_INACTIVE);
            DshWpInfo.set_unload_state(SOPE_INACTIVE);
            DshWpInfo.set_monitor_state(SOPE_INACTIVE);
        }

        // メッセージの送信
        public static void send_wp_msg(int attr, int code, int end_status, int para1, IntPtr para2, IntPtr para3)
        {
            // The struct is filled on the caller's stack and then copied into unmanaged memory, so
            // the queue stores only a pointer.
            DshWpInfo.DSH_WP_MSG info;
            info = new DshWpInfo.DSH_WP_MSG();
            info.code = code;
            info.end_status = end_status;
            info.para1 = para1;
            info.para2 = para2;
            info.para3 = para3;

            IntPtr msg_ptr;
            // Ownership of msg_ptr moves to the receiver: wait_msg frees it with FreeCoTaskMem
            // after copying it back. para2 and para3 are copied as raw pointer values, so whatever
            // they point to is not freed by either side.
            int size = Marshal.SizeOf(info);
            msg_ptr = Marshal.AllocCoTaskMem(size);
            Marshal.StructureToPtr(info, msg_ptr, false);




            // The message is queued before the event is set. A woken worker therefore always finds
            // it when it checks its queue.
            switch (attr)
            {
                case DshWpInfo.ATTR_LOAD:
                    DshWpInfo.wp_load.msg_queue.put(msg_ptr);
                    // After stop_load the thread has ended, so the message only stays queued.
                    if (DshWpInfo.wp_load.trigEvent != null)
                    {
                        DshWpInfo.wp_load.trigEvent.Set();
                    }
                    break;

                // The Proc and Unload branches follow the same queue-then-signal pattern as Load.
                case DshWpInfo.ATTR_PROC:
                    DshWpInfo.wp_proc.msg_queue.put(msg_ptr);
                    if (DshWpInfo.wp_proc.trigEvent != null)
                    {
                        DshWpInfo.wp_proc.trigEvent.Set();
                    }
                    break;

                case DshWpInfo.ATTR_UNLOAD:
                    DshWpInfo.wp_unload.msg_queue.put(msg_ptr);
                    if (DshWpInfo.wp_unload.trigEvent != null)
                    {
                        DshWpInfo.wp_unload.trigEvent.Set();
                    }
                    break;
                // An attr other than the three worker attributes queues nothing and sets no event.
                default:
                    break;
            }
        }
    }

    public class wp_func
    {
        // メッセージ待ち(メッセージを受け取る)
        public static int wait_msg(ref int abort_flag, ref DshList msg_queue, ref DshWpInfo.DSH_WP_MSG msg)
        {
            // The thread pulls one message at a time from the given queue and blocks until one
            // arrives or abort_flag becomes nonzero.
            IntPtr msg_ptr;
            msg_ptr = new IntPtr();
            // abort_flag is passed by ref, so this loop reads the worker's live field. A stop_load
            // on another thread ends the polling instead of the loop seeing a copied zero forever.
            while (abort_flag == 0)
            {
                msg_ptr = msg_queue.get();
                if (msg_ptr != IntPtr.Zero) break;

                Thread.Sleep(10);
            }
            // -1 tells the caller it was aborted, and msg is left unchanged in that case.
            if (abort_flag != 0) return (-1);

            // The message is copied back into the caller's struct, and then the buffer allocated
            // in send_wp_msg is released.
            msg = (DshWpInfo.DSH_WP_MSG)Marshal.PtrToStructure(msg_ptr, typeof(DshWpInfo.DSH_WP_MSG));
            Marshal.FreeCoTaskMem(msg_ptr);

            return 0;
        }
    }
    // Load ＷＰ

    public class WpLoad
    {
        // メインフォームのハンドル
        private formMain fm;
        /// <summary>
        /// h_main is static and set in each constructor, so all WpLoad instances share the handle
        /// of the latest main form.
        /// </summary>
        private static IntPtr h_main;
        /// <summary>
        /// These carrier status fields are copied into the equipment SVs by set_SV_value.
        /// </summary>
        public int load_transfer_status;
        public int load_carid_status;
        public int load_slotmap_status;
        public int load_port_association_status;
        public int load_car_access_status;
        /// <summary>
        /// port is the load port in use now. next_port alternates 1 and 2 between loads.
        /// </summary>
        private int port;
        private int next_port;
        /// <summary>
        /// carid_index picks which of the three carrier IDs get_next_carid hands out next.
        /// </summary>
        private int carid_index;
        private string carid;


        /// <summary>
        /// These helper objects are created on the worker thread at the start of load_thread, not
        /// in the constructor.
        /// </summary>
        private DshEngClass.DshSV sv_class;
        private DshEngClass.DshCar car_class;

        private DshWpInfo wp_info;
        /// <summary>
        /// trigEvent is an auto-reset event, so each Set releases one WaitOne and then clears
        /// itself.
        /// </summary>
        public AutoResetEvent trigEvent;
        private Thread thread;
        public int state;
        /// <summary>
        /// abort_flag is nonzero when the thread is to stop. stop_load, error_abort, set_abort_flag
        /// or a REQ_STOP message can set it.
        /// </summary>
        public int abort_flag;

        /// <summary>
        /// Other threads fill msg_queue through send_wp_msg. qmsg holds the last message taken, and
        /// it is kept across loop passes.
        /// </summary>
        public DshList msg_queue;
        public DshWpInfo.DSH_WP_MSG qmsg;

        /// <summary>
        /// active_flag is static, so it reports whether any WpLoad thread is running. It is 1 from
        /// the start of load_thread until the loop exits.
        /// </summary>
        public static int active_flag;
        public static IntPtr h_monitor;

        //コンストラクタ
        public WpLoad()
        {
            // set_state writes both this instance's state and the shared DshWpInfo load state.
            set_state(DshWpInfo.SOPE_IDLE);

            // formMain.fm must already exist, because its handle is read here.
            fm = formMain.fm;
            h_main = fm.Handle;

            trigEvent = new AutoResetEvent(false);
            msg_queue = new DshList(16);

            wp_info = new DshWpInfo();
            qmsg = new DshWpInfo.DSH_WP_MSG();

            // Registering this instance lets send_wp_msg with ATTR_LOAD reach its queue and event.
            DshWpInfo.wp_load = this;
            carid_index = 0;
            next_port = 1;

            // The SV fields start as not read, not executed, not associated and not accessed, and
            // carid starts empty.
            init_SV_value();

        }

        public void set_abort_flag()
        {
            // This only sets the flag. Unlike stop_load it does not set trigEvent, so a thread
            // blocked in WaitOne stays there until the next message arrives.
            abort_flag = 1;
        }

        private string get_next_carid(ref int index)
        {
            string id = "";
            // The caller gets the index before it advances. Three calls return CARID_01 with 0,
            // CARID_02 with 1 and CARID_03 with 2, and the fourth call starts again at CARID_01
            // with 0.
            index = carid_index;
            // The index cycles 0 to 1 to 2 and back to 0.
            switch (carid_index)
            {
                case 0:
                    carid_index++;
                    id = "CARID_01"; // No_1 Normal
                    break;
                case 1:
                    carid_index++;
                    id = "CARID_02"; // No_1 Blank_Car
                    break;
                case 2:
                    carid_index = 0;
                    id = "CARID_03"; // No_2 Normal
                    break;
                default:
                    break;
            }
            return id;
        }

        private void set_state(int st)
        {
            // Keeping state and DshWpInfo's load state equal lets other threads and forms read
            // this worker's progress.
            state = st;
            DshWpInfo.set_load_state(st);
        }

        // ---- スレッドの操作 ----
        // スレッドの開始
        public void start_load()
        {
            // The monitor handle is saved once here, so the monitor form must exist before the
            // thread starts.
            h_monitor = DshWpInfo.get_monitor_handle();
            set_state(DshWpInfo.SOPE_LOAD_IDLE);
            // A new thread is created on every call, and it runs load_thread until abort_flag
            // becomes nonzero.
            thread = new Thread(new ThreadStart(load_thread));
            thread.Start();
        }
        // スレッドの停止
        public void stop_load()
        {
            // Setting the event after the flag wakes a thread blocked in WaitOne. The thread then
            // sees the flag and leaves its loop.
            abort_flag = 1;
            if (trigEvent != null)
            {
                trigEvent.Set();
            }

        }

        private void error_abort(string err_str)
        {
            // The caller breaks out of the switch after this, and the while condition then ends
            // the thread because abort_flag is set.
            OutLog(err_str);
            abort_flag = 1;

            if (trigEvent != null) trigEvent.Set();
        }
        // スレッド開始
        private void load_thread()
        {
            // state is assigned directly here because start_load has already published
            // SOPE_LOAD_IDLE through set_state.
            active_flag = 1;
            int ei = 0;
            // The state machine handles one state per pass of the loop.
            state = DshWpInfo.SOPE_LOAD_IDLE;
            int jmpflag = 0;

            sv_class = new DshEngClass.DshSV();
            car_class = new DshEngClass.DshCar();

            disp_state("IDLE状態");

            // jmpflag = 1 means the step just done needs no host message, so the next pass skips
            // the queue and runs the new state at once. qmsg then still holds the previous
            // message. States that end without setting it, such as READ_CARID and READ_SLOTMAP,
            // wait for the next queued message.
            while (abort_flag == 0)
            {
                if (jmpflag == 0)
                {
                    // The event only signals that a message may exist. wait_msg then polls the
                    // queue every 10 ms until it gets one or abort_flag is set. stop_load and
                    // error_abort set the event so that this wait returns. Messages queued while
                    // the thread was busy leave one signal, so it waits only on an empty queue.
                    if (msg_queue.get_count() == 0) trigEvent.WaitOne();
                    // This check catches a stop that arrived while WaitOne was blocked.
                    if (abort_flag != 0) break;
                    ei = wp_func.wait_msg(ref abort_flag, ref msg_queue, ref qmsg);

                    // A REQ_STOP message ends the thread the same way stop_load does.
                    if (qmsg.code == DshWpInfo.REQ_STOP)
                    {
                        abort_flag = 1;
                    }
                    if (abort_flag != 0) break;
                }
                else
                {
                    Thread.Sleep(100);  //　他のスレッドのletgo待ち用
                }
                // The skip applies to one pass only, and a state sets jmpflag again if it needs
                // another pass without a message.
                jmpflag = 0;

                // state 値による分岐
                switch (state)
                {
                    // Only a REQ_LOAD message starts a load here, and any other message is dropped
                    // in the idle state.
                    case DshWpInfo.SOPE_LOAD_IDLE:
                        if (qmsg.code == DshWpInfo.REQ_LOAD)
                        {
                            // ここで 端子ＨＷが正常起動

                            System.Threading.Thread.Sleep(1000);    // SIM用 端子ﾊｰﾄﾞｳｪｱの挙動模擬

                            // wParam 1 tells the main form that a load has begun. The same message
                            // with 0 is sent when slot map checking completes.
                            WinAPI.SendMessage(h_main, formMain.WM_WP_LOAD, 1, 0);
                            // Ports alternate: the first load uses port 1, the second port 2, the
                            // third port 1 again.
                            port = next_port;
                            if (port == 1)
                                next_port = 2;
                            else
                                next_port = 1;
                            // Monitor表示 初期化
                            send_monitor_msg(formMonitor.WM_CARID_INDEX, -1);
                            send_monitor_msg(formMonitor.WM_RCPID, "");
                            send_monitor_msg(formMonitor.WM_PRJID, "");
                            send_monitor_msg(formMonitor.WM_CJID, "");
                            send_monitor_msg(formMonitor.WM_CAR_USAGE, "");
                            send_monitor_msg(formMonitor.WM_CAR_LOCATION, "");
                            send_monitor_msg(formMonitor.WM_RESET, 0);
                            // The selected port is sent to the monitor as a raw message number.
                            send_monitor_msg(3020, port);
                            DshWpInfo.set_port(port);
                            sv_class.set_id(DshEngClass.SVID.VAR_PORT);
                            sv_class.set_value(port);
                            // The port SV is set just before the event, so the report carries the
                            // port for this load.
                            ei = send_s6f11_wait(DshEngClass.CEID.CE_ReadyToLoad);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_ReadyToLoad");
                                break;
                            }

                            // Performance timer 0 is started when the load begins.
                            DshEngClass.DshLib.StartPerformanceTimer(0);
                            set_state(DshWpInfo.SOPE_LOAD_START);

                            disp_state(" Load 開始, ﾛｰﾄﾞ終了待ち");

                            jmpflag = 1;

                        }
                        break;

                    // This state runs right after LOAD_IDLE through jmpflag, re-sets the port SV
                    // and reports the transfer as blocked.
                    case DshWpInfo.SOPE_LOAD_START:
                        sv_class.set_id(DshEngClass.SVID.VAR_PORT);
                        sv_class.set_value(port);
                        ei = send_s6f11_wait(DshEngClass.CEID.CE_LoadTransferBlocked);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadTransferBlocked");
                            break;
                        }
                        set_state(DshWpInfo.SOPE_LOAD_END);

                        disp_state(" Load 終了, CarID照合待ち");

                        jmpflag = 1;

                        break;

                    // The port lamp is lit, and the port text shows "???" until the carrier ID is
                    // read.
                    case DshWpInfo.SOPE_LOAD_END:
                        send_monitor_msg(3021, 0);
                        WinAPI.SendMessage(h_monitor, formMonitor.WM_PORT_LAMP, 1, port);
                        send_monitor_pt_dock("???", " ", " ");
                        ei = send_s6f11_wait(DshEngClass.CEID.CE_LoadMaterialArrived);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadMaterialArrived");
                            break;
                        }
                        set_state(DshWpInfo.SOPE_READ_CARID);

                        disp_state(" CardID照合開始, ﾎｽﾄ S3F17 ContentMap待ち");

                        // The 100 ms pause gives other threads time to act before the next state
                        // runs.
                        Thread.Sleep(100);  // 他スレットとの整合性

                        jmpflag = 1;
                        break;

                    // The next simulated carrier ID is taken and published to DshWpInfo, the
                    // monitor and the carrier ID SV before the host is told the load is waiting.
                    case DshWpInfo.SOPE_READ_CARID:
                        int index = 0;
                        carid = get_next_carid(ref index);
                        DshWpInfo.set_carid(carid);
                        send_monitor_msg(3022, 0);
                        send_monitor_pt_dock(carid, "", "");
                        sv_class.set_id(DshEngClass.SVID.VAR_CAR_ID);
                        sv_class.set_value(carid);
                        // index is 0, 1 or 2 and tells the monitor which of the three carrier IDs
                        // is in use.
                        send_monitor_msg(formMonitor.WM_CARID_INDEX, index);// RW 側に CARID を通知

                        ei = send_s6f11_wait(DshEngClass.CEID.CE_LoadWaitingForHost);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                            break;
                        }

                        // No jmpflag is set, so the thread waits for a host message before
                        // PORT_ASSOCIATED runs.
                        set_state(DshWpInfo.SOPE_PORT_ASSOCIATED);

                        disp_state("ID照合完了, FOUP ｵｰﾌﾟﾝ待ち");

                        break;
                    // Only an S3F17 message moves on from here. Any other message leaves the state
                    // unchanged and waits for the next one.
                    case DshWpInfo.SOPE_PORT_ASSOCIATED:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S3F17)
                        {
                            // The carrier object is built for the current ID to read its location
                            // and usage for the monitor, and it is disposed before the SVs are
                            // written.
                            car_class = new DshEngClass.DshCar(carid);
                            send_monitor_msg(formMonitor.WM_CAR_LOCATION, car_class.location); // RW 側に CARINFO を通知
                            send_monitor_msg(formMonitor.WM_CAR_USAGE, car_class.usage);  // RW 側に CARINFO を通知
                            car_class.Dispose();

                            load_port_association_status = DshEngClass.ASSOCIATION_STATE.ASSOCIATED;
                            // state is still SOPE_PORT_ASSOCIATED (4), which is inside READ_CARID
                            // to UNLOAD_START, so set_SV_value also writes the carrier statuses.
                            set_SV_value();
                            ei = send_s6f11_wait(DshEngClass.CEID.CE_LoadAssociated);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_LoadAssociated");
                                break;
                            }
                            set_state(DshWpInfo.SOPE_ID_VERIFY_END);

                            jmpflag = 1;
                        }
                        break;

                    // Three events are sent in order, and a failed send stops the chain and aborts
                    // the thread.
                    case DshWpInfo.SOPE_ID_VERIFY_END:
                        send_monitor_pt_dock("", carid, "");
                        ei = send_s6f11_wait(DshEngClass.CEID.CE_IdVerifyOK);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_IdVerifyOK");
                            break;
                        }
                        else
                        {
                            ei = send_s6f11_wait(DshEngClass.CEID.CE_SubstAtSource);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_SubstAtSource");
                                break;
                            }
                            ei = send_s6f11_wait(DshEngClass.CEID.CE_SubstOccupied);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_SubstOccupied");
                                break;
                            }
                        }
                        set_state(DshWpInfo.SOPE_OPEN_FOUP);

                        jmpflag = 1;

                        break;

                    // This state runs without a message after ID verification and reports that the
                    // FOUP is open.
                    case DshWpInfo.SOPE_OPEN_FOUP:
                        send_monitor_msg(3023, 0);
                        ei = send_s6f11_wait(DshEngClass.CEID.CE_OpenFoup);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_OpenFoup");
                            break;
                        }

                        set_state(DshWpInfo.SOPE_READ_SLOTMAP);

                        disp_state(" FOUPｵｰﾌﾟﾝ完了, SlotMap照合待ち");

                        jmpflag = 1;

                        break;

                    // CE_LoadWaitingForHost is sent again, this time for slot map checking. No
                    // jmpflag is set, so the thread waits for the next message.
                    case DshWpInfo.SOPE_READ_SLOTMAP:
                        send_monitor_msg(3024, 0);
                        ei = send_s6f11_wait(DshEngClass.CEID.CE_LoadWaitingForHost);
                        if (ei != 0)
                        {
                            error_abort("S6F11 send error CEID = CE_LoadWaitingForHost");
                            break;
                        }
                        set_state(DshWpInfo.SOPE_SLOTMAP_VERIFY_END);

                        disp_state(" SlotMap照合開始, ﾎｽﾄ S3F17 Proceed待ち");
                        break;

                    // A second S3F17 completes the cycle, and the worker returns to LOAD_IDLE for
                    // the next REQ_LOAD.
                    case DshWpInfo.SOPE_SLOTMAP_VERIFY_END:
                        if (qmsg.code == DshWpInfo.REQ_MSG_S3F17)
                        {
                            ei = send_s6f11_wait(DshEngClass.CEID.CE_SlotMapVerifyOK);
                            if (ei != 0)
                            {
                                error_abort("S6F11 send error CEID = CE_SlotMapVerifyOK");
                                break;
                            }
                            set_state(DshWpInfo.SOPE_LOAD_IDLE);
                            // wParam 0 tells the main form that this load sequence is finished.
                            WinAPI.SendMessage(h_main, formMain.WM_WP_LOAD, 0, 0);
                            disp_state(" SlotMap照合完了, ﾎｽﾄ Process Program待ち");
                        }
                        break;
                    default:
                        break;
                }
            }
            // This line runs on every exit from the loop: a stop request, a REQ_STOP message or a
            // failed S6F11.
            active_flag = 0;
        }
        // S6F11 送信
        private int send_s6f11_wait(UInt32 ceid)
        {
            // The method returns the result of send_wait, where 0 means success. Callers treat any
            // other value as fatal.
            int ei;
            DshEngClass.DshS6F11Send s6f11_class = new DshEngClass.DshS6F11Send();
            ei = s6f11_class.send_wait(ceid);

            DshEngClass.DshCE ce_class = new DshEngClass.DshCE(ceid);
            // The CE object is created only to put the event name in the log line.
            if (ei == 0)
            {
                OutLog("  s6f11 ceid=" + ceid.ToString() + "  " + ce_class.name);
            }
            else
            {
                OutLog("  s6f11 send error ei=" + ei.ToString() + " ceid=" + ceid.ToString() +
                    "  " + ce_class.name);
            }
            ce_class.Dispose();
            return ei;
        }
        private void send_monitor_msg(int wm, int wPar)
        {
            // While the monitor is inactive, no window message is sent.
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE)
                return;

            WinAPI.SendMessage(h_monitor, wm, wPar, 0);
        }
        private void send_monitor_msg(int wm, string wPar)
        {
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE)
                return;

            IntPtr strP;

            // The string is copied as ANSI into unmanaged memory. SendMessage does not return
            // until the window has handled the message, so freeing the copy right after is done
            // once the receiver has read it.
            strP = Marshal.StringToCoTaskMemAnsi(wPar);
            WinAPI.SendMessage(h_monitor, wm, strP, 0);
            Marshal.FreeCoTaskMem(strP);
        }

        /// <summary>
        /// The three monitor texts for the current port are sent. Unlike the other helpers, this
        /// one does not check the monitor state first.
        /// </summary>
        private void send_monitor_pt_dock(string pt_txt, string dock_txt, string work_txt)
        {
            IntPtr strP;

            strP = Marshal.StringToCoTaskMemAnsi(pt_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_PT_TEXT, strP, port);
            Marshal.FreeCoTaskMem(strP);

            strP = Marshal.StringToCoTaskMemAnsi(dock_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_DOCK_TEXT, strP, port);
            Marshal.FreeCoTaskMem(strP);

            strP = Marshal.StringToCoTaskMemAnsi(work_txt);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_WORK_TEXT, strP, port);
            Marshal.FreeCoTaskMem(strP);
        }

        // 状態表示
        private void disp_state(string str)
        {
            // This sends the state text to the monitor with the same copy-send-free steps as
            // send_monitor_msg.
            if (DshWpInfo.get_monitor_state() == DshWpInfo.SOPE_INACTIVE)
                return;

            IntPtr strP;
            strP = Marshal.StringToCoTaskMemAnsi(str);
            WinAPI.SendMessage(h_monitor, formMonitor.WM_STATE, strP, 0);
            Marshal.FreeCoTaskMem(strP);
        }

        // SV値の初期化
        private void init_SV_value()
        {
            carid = "";
            // The transfer status starts at 2. The other statuses start at their not-read or
            // not-associated values.
            load_transfer_status = 2;
            load_carid_status = DshEngClass.CARRIER_ID_STATUS.ID_NOT_READ;
            load_slotmap_status = DshEngClass.SLOTMAP_STATUS.READ_NOT_EXECUTED;
            load_port_association_status = DshEngClass.ASSOCIATION_STATE.NOT_ASSOCIATED;
            load_car_access_status = DshEngClass.CARRIER_ACCESSING_STATUS.CA_NOT_ACCESSED;

        }
        private void set_SV_value()
        {
            int ei;
            DshEngClass.DshCar car_class = new DshEngClass.DshCar();
            // Carrier statuses are written only when state is between READ_CARID (3) and
            // UNLOAD_START (18). Both idle states (0 and 100 and up) skip this.
            if (state >= DshWpInfo.SOPE_READ_CARID &&
                state <= DshWpInfo.SOPE_UNLOAD_START)
            {
                car_class.id = carid;
                ei = car_class.set_id_status(load_carid_status);
                OutLog("      SetCarIdStatus ei=" + ei.ToString());
                ei = car_class.set_map_status(load_slotmap_status);
                OutLog("      SetCarMapStatus ei=" + ei.ToString());
                ei = car_class.set_acc_status(load_car_access_status);
                OutLog("      SetCarAccessStatus ei=" + ei.ToString());
            }
            // Each set_value writes to the SV chosen by the set_id before it, so the pairs must
            // stay in this order.
            DshEngClass.DshSV sv_class = new DshEngClass.DshSV();
            sv_class.set_id(DshEngClass.SVID.VAR_CAR_ID);
            sv_class.set_value(carid);
            sv_class.set_id(DshEngClass.SVID.VAR_TRANSFER_STATUS);
            sv_class.set_value(load_transfer_status);
            sv_class.set_id(DshEngClass.SVID.VAR_CAR_ID_STATUS);
            sv_class.set_value(load_carid_status);
            sv_class.set_id(DshEngClass.SVID.VAR_SLOTMAP_STATUS);
            sv_class.set_value(load_slotmap_status);
            sv_class.set_id(DshEngClass.SVID.VAR_PORT_ASSOCIATION_STATUS);
            sv_class.set_value(load_port_association_status);
            sv_class.set_id(DshEngClass.SVID.VAR_CARRIER_ACCESSING_STATUS);
            sv_class.set_value(load_car_access_status);
            car_class.Dispose();
            sv_class.Dispose();
        }

        // Log表示
        private void OutLog(string str)
        {
            // The newline is added here, so callers pass text without one.
            formMain.fm.OutLog(str + "\n");
        }


    }
}
