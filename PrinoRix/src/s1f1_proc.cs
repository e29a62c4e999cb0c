/*
 * Answers S1F1 by reading the model name and software revision from their EC entries. It encodes
 * them as an S1F2 list of two ASCII items in a 64-byte buffer and sends that buffer as the reply
 * to trid.
 */
using System;
using DshEngClass;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace PrinoRix
{
    class s1f1_proc
    {
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s1f1(uint trid, ref DSHMSG smsg)
        {
            DshEC dec_ec = new DshEC(eng_id.EC_Mdln);
            string mdl = DshLib.ptr_to_string(dec_ec.value, dec_ec.format);

            // The same DshEC is reused by switching its id, so both values must be read before the
            // Dispose call below.
            dec_ec.set_id(eng_id.EC_SoftRev);
            string swver = DshLib.ptr_to_string(dec_ec.value, dec_ec.format);
            dec_ec.Dispose();

            DSHMSG ms;
            ms = new DSHMSG();
            ms.stream = 1;
            ms.function = 2;
            // A W-bit of 0 marks S1F2 as a message that expects no reply.
            ms.wbit = 0;
            IntPtr ms_ptr = Marshal.AllocCoTaskMem(64);
            ms.buffer = ms_ptr;
            ms.length = 64;

            // The items are written in order: a two-element list header, then the model name, then
            // the revision.
            HSMS.D_InitItemPut(ref ms);
            HSMS.D_PutItem(ref ms, HSMS.SECS2_FMT_LIST, IntPtr.Zero, 2);
            HSMS.D_PutItem(ref ms, DV.A, mdl, 6);
            HSMS.D_PutItem(ref ms, DV.A, swver, 6);

            DshEngine.send_response(trid, ref ms);

            // The buffer is freed right after send_response returns, so nothing may hold on to
            // ms.buffer past that call.
            Marshal.FreeCoTaskMem(ms_ptr);
        }
    }
}
