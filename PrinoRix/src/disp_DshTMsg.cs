/*
 * Writes a terminal message's ID and text, or a multi-line message's ID, count and 0-numbered
 * lines, to the main form's log. Output goes through the static formMain.fm, and a newline is
 * added to each line.
 */
using System;
using DshEngClass;


namespace PrinoRix
{
	class disp_DshTMsg
	{
		private static void OutLog(String str)
		{
			formMain.fm.OutLog(str + "\n");
		}

		public static void disp_DshTermMsg(ref DshEngClass.DshTermMsg info)
		{
			OutLog("----- DshTermMsg Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    text  = " + info.text);
			OutLog("");
		}

		public static void disp_DshTermMultiMsg(ref DshEngClass.DshTermMultiMsg info)
		{
			OutLog("----- DshTermMultiMsg Class Information -----");
			OutLog("    tid   = " + info.tid.ToString());
			OutLog("    count = " + info.count.ToString());
			for (int i = 0; i != info.count; i++) {
				OutLog("      " + i.ToString() + ". " + info.list[i]);
			}
			OutLog("");
		}
	}
}
