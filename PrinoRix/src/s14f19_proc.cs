/*
 * Holds two static settings and empty bodies for the S14F19 routines. When poll dispatches S14F19
 * to s14f19, nothing is decoded and no reply is sent.
 */
using DshEngClass;

namespace PrinoRix
{
    class s14f19_proc
    {
        public static int SV_OPT = 1;
        public static int s14f19_flag = 0;
        static private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }
        static public void s14f19(uint trid, ref DSHMSG smsg)
        {
        }
        static public void s14f19_GEN(uint trid, ref DSHMSG smsg)
        {
        }

        private static void disp_s14f19_GEN(ref TS14F19_INFO info)
        {
        }
        private static void disp_s14f19_para(int i, ref TGSV_PARA pinfo){
        }

    }
}
