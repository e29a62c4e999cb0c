using System;
using System.Linq;
using System.Threading;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using DshEngClass;
using PrinoRix;


namespace PrinoRix
{
    // application sample
    public class DshList
    {
        //! @class DshList
        //! @brief thread-safe pointer list

        #region prototype

        public DshList(int size)
        {
            //! @fn DshList
            //! @brief DshList class
            //! @param[in] size list size

            this.size = size;
            // The backing array is sized once here; put and get wrap their indexes at this size,
            // so the list is a fixed-capacity ring.
            Array.Resize<IntPtr>(ref list, size);
        }

        /// <summary>
        /// The finalizer frees every pointer still queued, so anything left in the list when it is
        /// collected must come from the COM task allocator.
        /// </summary>
        ~DshList()
        {
            //! @fn ~DshList
            //! @brief deconstruct

            clear();
        }

        public int put(IntPtr ptr)
        {
            //! @fn put
            //! @brief add pointer to this list
            //! @param[in] ptr puinter
            //! @return 0 : OK
            //! @return -1 : list overflow

            int ret = 0;

            // The count check, the index move and the store must happen under one lock, or two
            // callers could take the same slot.
            Monitor.Enter(syncObject);
            try
            {
                if (count < size)
                {
                    // Wrap the put index back to slot 0 after the last slot. For example, with
                    // size 4, the fifth put lands in slot 0 once a get has freed a place.
                    if (pptr >= size) pptr = 0;
                    list[pptr++] = ptr;
                    count++;
                }
                else
                {
                    // When the list is full the pointer is not stored and is not freed, so the
                    // caller still owns it.
                    ret = -1;
                }
            }
            finally
            {
                Monitor.Exit(syncObject);
            }

            return ret;
        }

        /// <summary>
        /// Items come out in the order they were put in. IntPtr.Zero means the list is empty, so a
        /// zero pointer that was put in cannot be told apart from empty.
        /// </summary>
        public IntPtr get()
        {
            //! @fn get
            //! @brief get data from this list
            //! @return pointer data
            //! @return IntPtr.Zero no data

            IntPtr ret = IntPtr.Zero;

            Monitor.Enter(syncObject);
            try
            {
                if (count > 0)
                {
                    // The get index wraps the same way as the put index, so both walk the ring in
                    // step.
                    if (gptr >= size) gptr = 0;
                    ret = list[gptr++];
                    count--;
                }
            }
            finally
            {
                Monitor.Exit(syncObject);
            }

            return ret;
        }

        /// <summary>
        /// Each pointer taken out here is freed with Marshal.FreeCoTaskMem, so only pointers
        /// allocated that way may be put in the list.
        /// </summary>
        public void clear()
        {
            //! @fn clear
            //! @brief release pointer data, make list empty

            // clear list
            while (count > 0)
            {
                // get takes the lock on each call, while the count test in the loop reads count
                // without it.
                IntPtr ptr = get();
                if (ptr != IntPtr.Zero)
                    Marshal.FreeCoTaskMem(ptr);
            }
        }
        #endregion

        #region variable
        private int size;
        private IntPtr[] list;
        private int count = 0;
        private int pptr = 0;  //! put ptr
        private int gptr = 0;  //! get ptr
        private Object syncObject = new Object();   //! sync object
        #endregion
    }

    class class_Network
    {
        //! @class class_Network

        #region variable
        public string host_name = "";
        /// <summary>
        /// Only the first ip_count entries hold addresses; the rest stay null because the array is
        /// sized for every address family.
        /// </summary>
        public string[] ip_list;
        public int ip_count = 0;
        #endregion

        #region prototype

        public class_Network()
        {
            int i = 0;

            host_name = Dns.GetHostName();
            // The host entry and the address array come from two separate lookups, and the loop
            // below indexes both with the same index.
            IPHostEntry hostInfo = Dns.GetHostEntry(host_name);
            IPAddress[] ips = Dns.GetHostAddresses(host_name);
            i = hostInfo.AddressList.Length;
            // When the host has no addresses, ip_list stays null and ip_count stays 0.
            if (i > 0)
            {
                ip_list = new string[i];

                for (i = 0; i < hostInfo.AddressList.Length; i++)
                {
                    // Only IPv4 addresses are kept, packed from index 0 up.
                    if (ips[i].AddressFamily == AddressFamily.InterNetwork)
                    {
                        ip_list[ip_count++] = hostInfo.AddressList[i].ToString();
                    }
                }
            }

        }
        #endregion
    }
    public class SECS2_MsgReg
    {
        //! @class SECS2_MsgReg
        //! @brief register SECS2 message

        public DshEngine eng_class;
        public SECS2_MsgReg()
        {
            //! @fn SECS2_MsgReg
            //! @brief SECS2_MsgReg class



        }

        /// <summary>
        /// eng_class must be set before this call. It returns 0 when both types register, or the
        /// first nonzero result, and stops at that failure.
        /// </summary>
        public int set_SECS2_msg()
        {
            //! @fn set_SECS2_msg
            //! @param none
            //! @return if Zero, OK otherwise NG

            int ret = 0;

            // The do { } while (false) block lets each break skip the remaining registrations and
            // keep the failing code.
            do
            {
                // Primary msg
                if ((ret = eng_class.set_pri_msg(7, 3)) != 0) break;  // S7F3
                if ((ret = eng_class.set_pri_msg(10, 3)) != 0) break; // S10F3

            } while (false);

            return ret;

        }

    } // class

}   // namespace
