/*
 * Provides a pool of countdown timers driven by one System.Timers.Timer that ticks every 10 ms.
 * Slots sit in a fixed array and are chained by index into a free list and an active list, with
 * nil ending each chain. The array, list heads, tick timer and lock are static, so all instances
 * share them and a new instance rebuilds them. dsh_start_timer hands out a slot number and callers
 * block in wait_event on it. Each tick decrements every active count, and at zero or below it sets
 * that slot's event and returns the slot to the free list.
 */
using System;

namespace PrinoRix
{
    public class dsh_class_timer
    {
        const int nil = -1;
        static object syncObject = new object();
        struct timer_ctb
        {
            public int next;
            public int id;
            public int t_count;
            public System.Threading.AutoResetEvent evid;
        };
        static System.Timers.Timer dsh_timer;
        private int MAX_TIMER;
        static int top_ptr;
        static int free_ptr;
        static timer_ctb[] ctb;

        public dsh_class_timer()
        {
            setup_timer(64);
        }
        public dsh_class_timer(int count)
        {
            setup_timer(count);
        }

        void setup_timer(int count)
        {
            MAX_TIMER = count;
            top_ptr = nil;
            free_ptr = 0;

            ctb = new timer_ctb[MAX_TIMER];
            for (int i = 0; i < MAX_TIMER; i++)
            {
                ctb[i].id = i;
                // Only slots below MAX_TIMER - 2 link forward. For 64 slots the free list
                // therefore runs from 0 to 62, and slot 63 is never linked in.
                if (i < (MAX_TIMER - 2))
                {
                    ctb[i].next = i + 1;
                }
                else
                {
                    ctb[i].next = nil;
                }
            }

            dsh_timer = new System.Timers.Timer();
            // Interval is in milliseconds, which matches the divide by 10 in dsh_start_timer.
            dsh_timer.Interval = 10;
            dsh_timer.Elapsed += new System.Timers.ElapsedEventHandler(callback_timer);
            dsh_timer.Enabled = true;
        }

        public void stop_timer()
        {
            dsh_timer.Enabled = false;
            int ptr = top_ptr;
            while (ptr != nil)
            {
                ctb[ptr].evid.Close();
                ptr = ctb[ptr].next;
            }
            dsh_timer.Dispose();
            dsh_timer.Close();
        }

        public int dsh_start_timer(int tv)
        {
            // Milliseconds are turned into ticks by integer division. For example, 25 becomes 2
            // and fires on the second tick, while anything below 10 becomes 0.
            tv = tv / 10;
            System.Threading.Monitor.Enter(syncObject);
            int no = get_a_free();
            if (no != nil)
            {
                if (top_ptr == nil)
                {
                    top_ptr = no;
                    ctb[top_ptr].next = nil;
                    ctb[no].t_count = tv;
                }
                else
                {
                    ctb[no].next = top_ptr;
                    ctb[no].t_count = tv;
                    top_ptr = no;
                }
                // The event of the slot's last use is closed only now, so a wait or set_event
                // after that timer stopped still finds it.
                if (ctb[no].evid != null) ctb[no].evid.Close();
                ctb[no].evid = new System.Threading.AutoResetEvent(false);
            }
            System.Threading.Monitor.Exit(syncObject);
            // Returns nil when no slot is free. Since wait_event and set_event index ctb directly,
            // nil must not be passed to them.
            return no;
        }

        public void dsh_stop_timer(int timer_no)
        {
            System.Threading.Monitor.Enter(syncObject);
            do_stop_timer(timer_no);
            System.Threading.Monitor.Exit(syncObject);
        }

        /// <summary>
        /// Takes slot timer_no out of the active list and puts the slot back on the free list; its event
        /// stays open until the slot is used again. Callers must hold syncObject.
        /// </summary>
        private static void do_stop_timer(int timer_no)
        {
            int no = nil;
            int prev = nil;
            int ptr = top_ptr;
            if (top_ptr == timer_no)
            {
                top_ptr = ctb[timer_no].next;
                no = timer_no;
            }
            else if (ptr != nil)
            {
                prev = top_ptr;
                no = ctb[ptr].next;
                // The walk from the head keeps prev one step behind, so the unlink below can join
                // prev to the slot after timer_no.
                while (no != nil && no != timer_no)
                {
                    prev = no;
                    no = ctb[no].next;
                }
            }
            // When timer_no is not in the active list nothing changes.
            if (no != nil)
            {
                if (prev != nil)
                {
                    ctb[prev].next = ctb[timer_no].next;
                }
                ctb[timer_no].next = free_ptr;
                free_ptr = timer_no;
            }
        }

        int get_a_free()
        {
            int no = free_ptr;
            if (no != nil)
            {
                free_ptr = ctb[no].next;
                ctb[no].next = nil;
            }
            return no;
        }

        public void wait_event(int timer_no)
        {
            // Blocks until the tick callback or set_event signals. Because this is an
            // AutoResetEvent, one signal releases one wait, and a signal given before the wait is
            // held until the wait arrives.
            ctb[timer_no].evid.WaitOne();
        }

        public void set_event(int timer_no)
        {
            ctb[timer_no].evid.Set();
        }

        private static void callback_timer(Object myObject, EventArgs myEventArgs)
        {
            // The tick timer stays off while the list is walked, so a slow pass cannot overlap the
            // next tick; it is turned back on at the end.
            dsh_timer.Enabled = false;
            System.Threading.Monitor.Enter(syncObject);
            int ptr = top_ptr;
            while (ptr != nil)
            {
                // next is saved first because do_stop_timer rewrites this slot's next to point
                // into the free list.
                int next = ctb[ptr].next;
                ctb[ptr].t_count--;
                // A count that starts at zero fires on the first tick.
                if (ctb[ptr].t_count <= 0)
                {
                    ctb[ptr].evid.Set();
                    do_stop_timer(ptr);
                }
                ptr = next;
            }
            System.Threading.Monitor.Exit(syncObject);
            dsh_timer.Enabled = true;
        }
    }
}
