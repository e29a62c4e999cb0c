/*
 * Checks the engine's backup files for one kind or for all kinds, and writes the outcome to the
 * main form's log. ExamineBackupFile derives the backup folder from the form's base directory and
 * calls the matching DshEngine check. For a single kind it passes the result to disp_check_result.
 * That method reads DshEngine's static rec_count, file_name, time_stamp and generation, so it is
 * called straight after the check it reports.
 */
using System;
using DshEngClass;


namespace PrinoRix
{
	class class_ExamineBackupFile
	{
		//----- バックアップファイルの点検

		public static void ExamineBackupFile(formMain fm, int check_kind, string bkup_file_name)
		{

		    int result = 0;
		    string bkup_file_dir;
		    string fail_path = " ";

		    // The backup folder is the base path with "bin64" replaced by "backup"; the "bin"
		    // replacement runs only when "bin64" does not occur.
		    bkup_file_dir = fm.BASE_DIR.Replace("bin64", "backup");
		    // If the base path contains neither "bin64" nor "bin", the base path itself is used as
		    // the backup folder.
		    if (bkup_file_dir == fm.BASE_DIR) {
				bkup_file_dir = fm.BASE_DIR.Replace("bin", "backup");
		    }

		    // fail_path starts as 128 spaces and is passed by ref, so check_backup_all can hand
		    // back the path of the failing file.
		    fail_path = fail_path.PadRight(128, ' ');

		    // Case 0 checks every backup and logs the result here; 1 to 11 each check one kind,
		    // and any other check_kind leaves result at 0.
		    switch (check_kind) {
		        case 0:
		            result = DshEngine.check_backup_all(bkup_file_dir, ref fail_path);
		            fm.OutLog(" Backup File Check Result = " + result.ToString());
		            // A negative result is logged together with fail_path. Any other result logs
		            // only the number.
		            if (result < 0) {
		                fm.OutLog("   error backup file = " + fail_path);
		            }
		            break;

		        case 1:
		            result = DshEngine.check_backup_EC(bkup_file_dir);
		            break;

		        case 2:
		            result = DshEngine.check_backup_SV(bkup_file_dir);
		            break;

		        case 3:
		            result = DshEngine.check_backup_DV(bkup_file_dir);
		            break;

		        case 4:
		            result = DshEngine.check_backup_RP(bkup_file_dir);
		            break;

		        case 5:
		            result = DshEngine.check_backup_CE(bkup_file_dir);
		            break;

		        case 6:
		            result = DshEngine.check_backup_PP(bkup_file_dir);
		            break;

		        case 7:
		            result = DshEngine.check_backup_RCP(bkup_file_dir);
		            break;

		        case 8:
		            result = DshEngine.check_backup_CAR(bkup_file_dir);
		            break;

		        case 9:
		            result = DshEngine.check_backup_SUBST(bkup_file_dir);
		            break;

		        case 10:
		            result = DshEngine.check_backup_PRJ(bkup_file_dir);
		            break;

		        case 11:
		            result = DshEngine.check_backup_CJ(bkup_file_dir);
		            break;

		    }

		    // Case 0 has already logged its own result, so only single-kind checks go to
		    // disp_check_result.
		    if (check_kind != 0) {
		        disp_check_result(fm, check_kind, result, bkup_file_name);
		    }
		}

		private static void disp_check_result(formMain fm, int check_kind, int ei, string bkup_file_name)
		{
		    fm.OutLog("");
		    fm.OutLog("  check_backup_" + bkup_file_name + "  : result = " + ei.ToString());
		    // Result 0 with no records means no backup exists. A negative result, or a positive
		    // result with zero records, logs only the result line.
		    if (ei == 0 && DshEngine.rec_count == 0) {
		        fm.OutLog("    No backup file");
		        return;
		    }
		    if (ei >= 0 && DshEngine.rec_count > 0) {
		        fm.OutLog("    Valid FileName : " + DshEngine.file_name);
		        fm.OutLog("    Time Stamp     : " + DshEngine.time_stamp);
		        fm.OutLog("    # of Records   : " + DshEngine.rec_count.ToString());
		        fm.OutLog("    Generation     : " + DshEngine.generation.ToString());

		    }
		}
	}
}
