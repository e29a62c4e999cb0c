/*
 * Writes the fields of one alarm record to the main form's log, one line per field followed by a
 * blank line. alcd is shown as two hex digits, so 5 prints as 0x05.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class disp_alarm
    {
        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_S5F1(ref DshEngClass.DshAlarm info)
        {
            OutLog("----- DshAlarm Class Information -----");
            OutLog("    alid  = " + info.alid + "  " + info.name);
            OutLog("    on_off= " + info.on_off.ToString());
            OutLog("    alcd  = 0x" + info.alcd.ToString("x2"));
            OutLog("    altx  = " + info.altx);
            OutLog("");
        }
    }
}
