/*
 * Exports a DataGridView to a Shift_JIS CSV file and then opens that file in an external program.
 * The program's path is held in a static field. SaveDgvFile asks the user for a path and passes it
 * to DgvOutCsv. DgvOutCsv creates the folder if needed, replaces any existing file, writes a
 * quoted header row and one quoted line per grid row, and on success passes the path to ShowCsv.
 * SetExcelProgram changes which program ShowCsv starts on later calls.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;


namespace ValreTec
{
	public class PrilavelDgvCsv
	{
		public static string excel_program = @"C:\Program Files\Microsoft office\office\excel.exe";
		/// <summary>
		/// This is the value of the flag argument that makes DgvOutCsv wrap non-empty column 1
		/// values in angle brackets.
		/// </summary>
		private static int YAMA_KAAKO_flag = 1;

		public static void SetExcelProgram(string path)
		{
			excel_program = path;
		}

		/// <summary>
		/// If the file is missing, this shows a message and returns; otherwise it starts
		/// excel_program with the path quoted as one argument, so a path with spaces stays whole,
		/// and it does not wait for that program.
		/// </summary>
		public static void ShowCsv(String path)
		{
			if (!File.Exists(path))
			{
				MessageBox.Show("!! " + path + " ﾌｧｲﾙが見つかりませんでした。");
				return;
			}

			Process p = new System.Diagnostics.Process();
			p.StartInfo.FileName = excel_program;
			p.StartInfo.Arguments = "\"" + path + "\"";
			p.Start();
		}

		/// <summary>
		/// Only the first character is checked: "7ab" gives "7", which compares between "0" and
		/// "9", so the result is true; null and "" give false.
		/// </summary>
		private static bool check_a_string(string s)//１バイト文字のみ０−９は真を返す。
		{
			if (s == null ) return false;
			if (s == "") return false;
			string ss = s.Substring(0, 1);
			if ( 0 <= ss.CompareTo("0") && 0 >= ss.CompareTo("9"))
			{
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// This returns -1 only when the dialog is cancelled; after OK it returns 0 whatever
		/// DgvOutCsv returns, because that result is not kept.
		/// </summary>
		public static int SaveDgvFile(DataGridView dgv, string fname, int flag)
		{
			int ret = 0;
			SaveFileDialog dlg = new SaveFileDialog();
			dlg.Filter = "csv files (*.csv)|*.csv|All files (*.*)|*.*";
			dlg.FilterIndex = 1;
			dlg.FileName = fname;
			dlg.Title = "情報一覧表保存ﾌｧｲﾙ名を指定してください。";

			if (dlg.ShowDialog() == DialogResult.OK)
			{
				DgvOutCsv(dgv, dlg.FileName, flag);
			}
			else
			{
				ret = -1;
			}
			dlg.Dispose();
			return ret;
		}



		/// <summary>
		/// A bare name such as "list.csv" has an empty directory part, so the current directory is
		/// used instead.
		/// </summary>
		private static void GetDirAndFileName(string file, ref string dir, ref string fname)
		{
			dir = Path.GetDirectoryName(file);
			fname = Path.GetFileName(file);
			if (dir == String.Empty)
			{
				dir = Environment.CurrentDirectory;
			}
		}
		public static int DgvOutCsv(DataGridView dgv, string file_name,int flag)
		{
			// Stays -1 until every row is written.
			int ret = -1;
			string dir_name = "";
			string fname = "";

			StreamWriter strm = null;
			string cur_dir = System.Environment.CurrentDirectory;
			try
			{
				GetDirAndFileName(file_name, ref dir_name, ref fname);

				if (!Directory.Exists(dir_name))
				{
					Directory.CreateDirectory(dir_name);
				}

				// The writer below opens in append mode, so deleting the file first makes the
				// output start empty.
				if (File.Exists(file_name))
				{
					File.Delete(file_name);
				}

				Encoding enc = Encoding.GetEncoding("Shift_JIS");
				strm = new StreamWriter(file_name, true, enc);


				try
				{
					string sout = "";
					string wstr;
					// ncol is read once and used for the header and every data row, so each line
					// has the same number of fields.
					int ncol = dgv.ColumnCount;
					for (int i = 0; i < ncol; i++)
					{
						if (dgv.Columns[i].HeaderText == null)
						{
							wstr = "";
						}
						else
						{
							wstr = dgv.Columns[i].HeaderText;
						}

						// Fields are wrapped in double quotes, and quotes inside a field are doubled.
						wstr = "\"" + wstr.Replace("\"", "\"\"") + "\"";
						if (i > 0) sout += ",";
						sout += wstr;
					}
					sout += "\n";
					strm.Write(sout);

					for (int ir = 0; ir < dgv.RowCount; ir++)
					{
						sout = "";

						for (int icol = 0; icol < ncol; icol++)
						{
							if (dgv[icol, ir].Value == null)
							{
								wstr = "";
							}
							else
							{
								wstr = dgv[icol, ir].Value.ToString();
							}

							if (icol > 0) sout += ",";
							// Column 1 is bracketed only when it is non-empty and flag equals
							// YAMA_KAAKO_flag: "A12" with flag 1 becomes "<A12>", and with flag 0
							// it stays "A12".
							if (icol == 1)
							{
								if (wstr != "")
								{
									if (flag == YAMA_KAAKO_flag)
									{
										wstr = "<" + wstr + ">";
									}
								}
								else
								{
									wstr = "";
								}
							}
							else
							{
								// Other columns are bracketed by the cell's ValueType, not by
								// their content, so an empty string cell becomes "<>". The quoting
								// below then turns ab"c into "<ab""c>".
								if (dgv[icol, ir].ValueType == typeof(string))
								{
									wstr = "<" + wstr + ">";
								}
							}
							wstr = "\"" + wstr.Replace("\"", "\"\"") + "\"";
							sout += wstr;
						}
						sout += "\n";
						strm.Write(sout);
					}
					// Setting strm to null after Close tells the finally block there is nothing
					// left to close.
					strm.Close();
					strm = null;
					ret = 0;
				}
				finally
				{
					if (strm != null)
					{
						strm.Close();
					}
					System.Environment.CurrentDirectory = cur_dir;
					// The file is opened only when the writing has finished.
					if (ret == 0)
					{
						ShowCsv(file_name);
					}
				}
			}
			catch (IOException)
			{
				// Any IOException from deleting, opening or writing the file ends up here and sets
				// ret to -1.
				MessageBox.Show("ファイル " + file_name + " が別のプロセスで使用中のため、保存できません。");
				ret = -1;

			}
			catch (Exception e)
			{
				// Any other failure is shown as it is; a file already written keeps ret 0.
				MessageBox.Show(e.Message);
			}
			return ret;
		}
	}
}
