/*
 * Writes a carrier record and its slots to the main form's log, one line per field. Both the full
 * carrier dump and the slot-only dump print each slot through disp_slot_info.
 */
using System.Windows.Forms;

namespace PrinoRix
{
    class disp_car_info
    {
        static void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        public static void disp_DshCar(ref DshEngClass.DshCar info)
        {
            OutLog("----- DshCar Class information -----");
            OutLog("    carid      = " + info.carid);
            OutLog("    capacity   = " + info.capacity.ToString());
            OutLog("    usage      = " + info.usage);
            OutLog("    location   = " + info.location);
            OutLog("    map status = " + info.map_status.ToString());
            OutLog("    acc status = " + info.acc_status.ToString());
            OutLog("    Id  status = " + info.id_status.ToString());
            OutLog("    slot count = " + info.slot_count.ToString());
            // The loop indexes slot_list from 0 to slot_count - 1, so slot_list must hold at least
            // slot_count entries. A count of zero or below prints no slot lines.
            if (info.slot_count > 0)
            {
                for (int i = 0; i < info.slot_count; i++)
                {
                    disp_slot_info(i, ref info.slot_list[i]);
                }
            }
            OutLog("");
        }

        /// <summary>
        /// Prints the same slot listing as disp_DshCar, without the carrier header fields.
        /// </summary>
        public static void disp_car_slot(ref DshEngClass.DshCar info)
        {
            OutLog("----- DshCar.slot_list Information -----");
            OutLog("    slot count = " + info.slot_count.ToString());
            if (info.slot_count > 0)
            {
                for (int i = 0; i < info.slot_count; i++)
                {
                    disp_slot_info(i, ref info.slot_list[i]);
                }
            }
            OutLog("");
        }

        public static void disp_slot_info(int i, ref DshEngClass.DshCarSlot info)
        {
            // i is the position in slot_list, not the slot id; the slot id is printed after it on
            // the same line.
            OutLog("     " + DshEngClass.DshLib.LeftPad(i.ToString(), 2) + ". slotid     = " + info.id.ToString());
            OutLog("        mid         = " + info.mid);
            OutLog("        substid     = " + info.substid);
            OutLog("        location    = " + info.location);
        }
    }
}
