/*
 * Writes the engine's serial number to the main form's log. It then writes the last-write time of
 * five fixed file names, each looked up in the current directory.
 */
using System;
using System.IO;

using DshEngClass;


namespace PrinoRix
{
    public class class_product_info
    {
        //----- プロダクト情報表示
        public static void display_product_info(formMain fm)
        {
            string label = DshEngine.SN;

            fm.OutLog("");
            fm.OutLog("===== DSHEng4 Program Information ======================");
            fm.OutLog("");
            fm.OutLog("  SN : " + label + "\n");

			// ----- プログラム更新日時の確認
            fm.OutLog("");
            fm.OutLog("----- File Time Stamp -----");

			string dir;

			dir = System.Environment.CurrentDirectory;
		    string sys_dir = System.Environment.SystemDirectory;

		// ----- 本プログラムの存在ディレクトリを調査する --------
			fm.OutLog("  Current Directory内");
			disp_time_stamp(fm, dir, "dsheng4.dll"       );
			disp_time_stamp(fm, dir, "eng4class.dll"     );
			disp_time_stamp(fm, dir, "dshdr2.dll"        );
			disp_time_stamp(fm, dir, "dsheng4xsn.dll"    );
			disp_time_stamp(fm, dir, "Eng4CsDemoV3.exe"  );

			fm.OutLog("");
		}

		private static void disp_time_stamp(formMain fm, string dir, string fname)
		{
		    DateTime dt;
		    // Names are padded to 20 characters so the colons line up. A missing file prints N/A
		    // instead of a time.
		    string padded_name = fname.PadRight(20, ' ');
		    string path = dir + "\\" + fname;

			if (File.Exists(path)) {
				// The time is formatted by DateTime.ToString, so its layout follows the current
				// culture.
				dt = File.GetLastWriteTime(path);
				fm.OutLog("     " + padded_name + " : " + dt.ToString());
			}
			else {
				fm.OutLog("     " + padded_name + " : N/A");
			}
		}
	}
}
