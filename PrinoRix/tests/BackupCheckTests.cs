/*
 * Tests formMain's backup check against the files the engine writes. Check points BASE_DIR at the
 * current folder, selects the kind by its text in cbBackup and clicks the button; the results are
 * read from the program log. Some tests delete or overwrite files in the shared backup folder, and
 * PRJ.bak is removed afterwards. The last test instead checks that the data format chosen when the
 * Rig starts shows up in the log and on the line.
 */
using System.IO;
using System.Text.RegularExpressions;
using Xunit;

namespace PrinoRix.Tests
{
    /// <summary>formMain's backup check (class_ExamineBackupFile) on the files the engine writes to DshEng4/backup.</summary>
    public class BackupCheckTests
    {
        /// <summary>
        /// The path is relative to the current folder; for example Backup("CE") is
        /// ..\backup\CE.bak.
        /// </summary>
        static string Backup(string kind) { return Path.Combine("..", "backup", kind + ".bak"); }

        static void Check(Rig rig, string kind)
        {
            rig.Form.BASE_DIR = Directory.GetCurrentDirectory();        // the program's folder, DshEng4/bin (not the runner's)
            // IndexOf gives −1 for a kind that is not listed, which leaves nothing selected.
            rig.Combo("cbBackup").SelectedIndex = rig.Combo("cbBackup").Items.IndexOf(kind);
            rig.Click("btnBackup");
        }

        [Fact]
        public void EachKindReportsItsFileAndTheGenerationFollowsTheWrites()
        {
            using (var rig = new Rig())
            {
                Check(rig, "all");
                rig.WaitLog(" Backup File Check Result = 0");
                Check(rig, "CE");
                // The regex captures the reported file name and its generation; CE.bak holds 51
                // records.
                var m = Regex.Match(rig.Log, @"  check_backup_CE  : result = 0\n    Valid FileName : (.*CE\.bak)\n    Time Stamp     : \d{4}/\d\d/\d\d \d\d:\d\d:\d\d\n    # of Records   : 51\n    Generation     : (\d+)");
                Assert.True(m.Success, rig.Log);
                Assert.Equal(Path.GetFullPath(Backup("CE")), Path.GetFullPath(m.Groups[1].Value));
                int generation = int.Parse(m.Groups[2].Value);
                var f = CeFormTests.Open<formCE>(rig, "btnCE");
                CeFormTests.Press(f, "btnSetEnable");                    // the engine writes CE.bak again
                Check(rig, "CE");
                // Setting CE enables makes the engine rewrite CE.bak, so for example generation 7
                // becomes 8.
                rig.WaitLog("    Generation     : " + (generation + 1));
                Check(rig, "EC");
                rig.WaitLog("  check_backup_EC  : result = 0\n    Valid FileName : ");
            }
        }

        /// <summary>
        /// A BASE_DIR ending in bin64 still resolves to the backup folder beside it. The root
        /// folder gets a unique name and is deleted in finally.
        /// </summary>
        [Fact]
        public void ABin64FolderChecksTheBackupFolderBesideIt()
        {
            string root = Path.Combine(Path.GetTempPath(), "prinorix-" + System.Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(root, "bin64"));
            Directory.CreateDirectory(Path.Combine(root, "backup"));
            try
            {
                using (var rig = new Rig())
                {
                    File.Copy(Backup("EC"), Path.Combine(root, "backup", "EC.bak"));
                    rig.Form.BASE_DIR = Path.Combine(root, "bin64");
                    rig.Combo("cbBackup").SelectedIndex = rig.Combo("cbBackup").Items.IndexOf("EC");
                    rig.Click("btnBackup");
                    var m = Regex.Match(rig.Log, @"  check_backup_EC  : result = 0\n    Valid FileName : (.*EC\.bak)\n");
                    Assert.True(m.Success, rig.Log);
                    Assert.Equal(Path.Combine(root, "backup", "EC.bak"), Path.GetFullPath(m.Groups[1].Value));
                }
            }
            finally { Directory.Delete(root, true); }
        }

        /// <summary>
        /// A missing file gives result 0 with "No backup file", so absence is not an error. A
        /// damaged PRJ.bak gives a negative result without a file name line, and the "all" check
        /// repeats that code and names PRJ.bak.
        /// </summary>
        [Fact]
        public void NoFileAndDamagedFileAreReported()
        {
            using (var rig = new Rig())
            {
                File.Delete(Backup("CJ"));
                Check(rig, "CJ");
                rig.WaitLog("  check_backup_CJ  : result = 0\n    No backup file");
                File.WriteAllText(Backup("PRJ"), "not a backup\n");
                try
                {
                    Check(rig, "PRJ");
                    var m = Regex.Match(rig.Log, @"  check_backup_PRJ  : result = (-\d+)\n");
                    Assert.True(m.Success, rig.Log);
                    Assert.DoesNotContain("PRJ.bak", rig.Log);
                    Check(rig, "all");
                    rig.WaitLog(" Backup File Check Result = " + m.Groups[1].Value + "\n   error backup file = ");
                    Assert.Matches(@"error backup file = .*PRJ\.bak", rig.Log);
                }
                finally { File.Delete(Backup("PRJ")); }
            }
        }

        /// <summary>
        /// Starting the Rig with dataFormat 2 makes every id format log as U2, and the host then
        /// sees U2 items in S6F11.
        /// </summary>
        [Fact]
        public void DataFormatChosenAtStartIsWhatTheEngineUses()
        {
            using (var rig = new Rig(dataFormat: 2))
            {
                rig.WaitLog(" VID  format   = U2 42\n ECID format   = U2 42");
                rig.WaitLog(" CEID format   = U2 42\n DATAID format = U2 42");
                rig.WaitUntil(() => Regex.IsMatch(rig.HostLog.ToString(), @"<- S6F11 W <L <U2 \d+> <U2 2> <L <L <U2 10> "), "ids as U2 on the line");
            }
        }
    }
}
