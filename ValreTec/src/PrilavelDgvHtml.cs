/*
 * Writes a DataGridView as an HTML 4.01 table to a Shift_JIS file, and can start an external
 * browser program on a file. MakeHtmlFile drives one export. It calls begin_html_out, which opens
 * the shared static writer strm and writes the head and a title bar. It then calls out_a_table,
 * which writes the table through that same writer, and finally closes the body and the document.
 * The column settings pass from the header pass to the body rows through static arrays, so one
 * export must finish before the next starts. InputHtmFileName asks for a path and remembers its
 * folder between calls.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Drawing;

namespace ValreTec
{
	public class PrilavelDgvHtml
	{
		/// <summary>
		/// This is the program that ShowHtml starts; SetIEProgram replaces it.
		/// </summary>
		public static string ie_program = @"C:\Program Files\Internet Explorer\IEXPLORE.EXE";

		private static string[] default_header = new string[]
		{
			"<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.01 Transitional//EN\">",
			"<HTML>",
			"<HEAD>",
			"<META name=\"GENERATOR\" content=\"IBM WebSphere Homepage Builder V6.0.1 for Windows\">",
			"<META http-equiv=\"Content-Type\" content=\"text/html; charset=Shift_JIS\">",
			"<META http-equiv=\"Content-Style-Type\" content=\"text/css\">",
			""
		};
		/// <summary>
		/// begin_html_out writes these entries one per line. Entry 5 gets the title appended and
		/// entry 6 joined on, and the loop stops there.
		/// </summary>
		private static string[] title_bar = new string[]
		{
            "<DIV style=\"width : 1000px;height : 14px;top : 4px;left : 4px;",
            "position : absolute;",
            "z-index : 1;",
            "visibility : visible;",
            " background-color : green;",
		    " id=\"Layer1\" align=\"left\"><FONT size=\"3\"><B><FONT color=\"#ffffff\">\u3000 ",
            "</FONT></B></FONT></DIV>",
		    ""
		};

		private static string[] tab_name = new string[]
		{
		    "<DIV style=\"width : 301px;height : 16px;top : 23px;left : 8px;",
		    " position : absolute;",
		    "z-index : 2;",
		    "visibility : visible;",
		    "background-color : silver;",
		    "\" id=\"Layer2\" align=\"center\">\u3000<B>",
		    "</B></DIV>",
		    ""
		};

		/// <summary>
		/// cur_dir, strm and the three *_tab arrays are static, so an export started during another
		/// would write through the same writer and tables.
		/// </summary>
		private static string cur_dir = "";
		private static StreamWriter strm = null;
		/// <summary>
		/// This is the start folder for InputHtmFileName: it is empty until first use, then holds
		/// the folder of the last chosen file.
		/// </summary>
		private static string DEFAULT_HTML_DIR = "";

        /// <summary>
        /// PutHtmlHeader writes entries until the first empty string, so the final "" only marks
        /// the end and is not written.
        /// </summary>
        private static string[] DEFAULT_HTML_HEADER = new string[]
		{
            "<!DOCTYPE HTML PUBLIC \"-//W3C//DTD HTML 4.01 Transitional//EN\">",
		    "<HTML>",
		    "<HEAD>",
		    "<META name=\"GENERATOR\" content=\"IBM WebSphere Homepage Builder V6.0.1 for Windows\">",
		    "<META http-equiv=\"Content-Type\" content=\"text/html; charset=Shift_JIS\">",
		    "<META http-equiv=\"Content-Style-Type\" content=\"text/css\">",
		    ""
		};


		public static void SetIEProgram(string path)
		{
			ie_program = path;
		}

		public static void ShowHtml(String path)
		{
			if (!File.Exists(path))
			{
				MessageBox.Show("!! " + path + " ﾌｧｲﾙが見つかりませんでした。");
				return;
			}

			Process p = new System.Diagnostics.Process();
			p.StartInfo.FileName = ie_program;
			p.StartInfo.Arguments = "\"" + path + "\"";
			p.Start();
		}

		/// <summary>
		/// If begin_html_out fails (-1), nothing more is written. The finished file is not opened
		/// here; ShowHtml has to be called separately.
		/// </summary>
		public static void MakeHtmlFile(DataGridView dgv, string fname, string title)
		{
            cur_dir = System.Environment.CurrentDirectory;
            int r = begin_html_out(fname, title);
            if (r < 0) return;
            try
            {
                //データの出力
                out_a_table(dgv);

                strm.WriteLine("</BODY>");
                strm.WriteLine("</HTML>");
                strm.Close();
                strm = null;
            }
            finally
            {
                if (strm != null)
                {
                    strm.Close();
                }

                System.Environment.CurrentDirectory = cur_dir;
            }

		}

	
		/// <summary>
		/// Returns the chosen path, or "" when the dialog is cancelled. The ?? "" keeps
		/// DEFAULT_HTML_DIR non-null when the path has no folder part.
		/// </summary>
		public static string InputHtmFileName(string fname)
		{
			string ret = "";
			SaveFileDialog dlg = new SaveFileDialog();
			dlg.Filter = "html files (*.html)|*.html|All files (*.*)|*.*";
			dlg.FilterIndex = 1;
			if (DEFAULT_HTML_DIR == "")
			{
				DEFAULT_HTML_DIR = System.Environment.CurrentDirectory;
			}
			dlg.InitialDirectory = DEFAULT_HTML_DIR;
			dlg.FileName = fname;
			dlg.Title = "情報一覧表保存ﾌｧｲﾙ名を指定してください。";

			if (dlg.ShowDialog() == DialogResult.OK)
			{
				ret = dlg.FileName;
				DEFAULT_HTML_DIR = Path.GetDirectoryName(ret) ?? "";
			}
			return ret;
		}

		/// <summary>
		/// Returns 0 with strm left open for the caller, or -1 after any exception. In that case
		/// the stream is closed and a message names the file.
		/// </summary>
		private static int begin_html_out(string file_name, string title)
		{
			int ret = 0;
			string dir_name = "";
			string fname = "";

            strm = null;
			string cur_dir = System.Environment.CurrentDirectory;
			try
			{
				GetDirAndFileName(file_name, ref dir_name, ref fname);

				if (!Directory.Exists(dir_name))
				{
					Directory.CreateDirectory(dir_name);
				}

				if (File.Exists(file_name))
				{
					File.Delete(file_name);
				}

				Encoding enc = Encoding.GetEncoding("Shift_JIS");
				// append is true, but the file was deleted just above, so it starts empty.
				strm = new StreamWriter(file_name, true, enc);


                PutHtmlHeader(strm, title);
	
				strm.WriteLine("<BODY>");
				    // Entries 0 to 4 are written as they are; at i == 5, entry 5, the padded title
				    // and entry 6 go on one line, then the loop breaks.
				    for (int i = 0; title_bar[i] != ""; i++)
				    {
						string ss;
						if ( i == 5)
						{
							ss = title_bar[i] + "&nbsp &nbsp &nbsp &nbsp" +
								title + "&nbsp &nbsp &nbsp" + title_bar[i + 1];
						}
						else
						{
							ss = title_bar[i];
						}
		    		    strm.WriteLine(ss);
						if(i == 5)break;
			    	}


				    strm.WriteLine("<BR>");

			}

			catch
			{
				if (strm != null)
				{
					strm.Close();
				}

				System.Environment.CurrentDirectory = cur_dir;
				MessageBox.Show("ファイル " + file_name + " 書き込みができませんでした。");
				ret = -1;
			}
			return ret;
		}

        public static void PutHtmlHeader(StreamWriter strmW, string title)
        { 
            for (int i = 0; DEFAULT_HTML_HEADER[i] != ""; i++)
            {
                strmW.WriteLine(DEFAULT_HTML_HEADER[i]);
            }

            // The title is written into the tag as given, without escaping.
            strmW.WriteLine("<title>" + title + "</title>");
            strmW.WriteLine("</HEAD>");

        }
		private static void out_a_table(DataGridView dgv)
		{
			// The table width is the grid width plus a quarter, using integer division: an
			// 800-pixel grid gives 800 + 200 = 1000.
			strm.WriteLine("<TABLE border=\"1\" cellspacing=\"0\" width= " + (dgv.Width + dgv.Width / 4).ToString() + ">");
				strm.WriteLine("<TBODY>");

					string ss;
					string wstr;
					string align;
					string width;
					string color;


					int ncol = dgv.ColumnCount;

					// These arrays are rebuilt on each call, with one entry per column. They carry
					// each column's align, width and colour to the body rows.
					align_tab = new string[ncol];
					width_tab = new string[ncol];
					color_tab = new string[ncol];

					strm.WriteLine("<TR>");
					for (int i = 0; i < ncol; i++)
					{
							// Header cells take the column's default alignment, or left if it is
							// unmapped. This value also seeds align_tab as the fallback for body
							// cells.
							align = get_align(dgv, i, 1);
							if (align == "")
							{
								align = "align=\"left\"";
							}
							align_tab[i] = align;

							width = get_cell_width(dgv, i);
							width_tab[i] = width;

							// Every header cell uses the grid's column-header background colour.
							color = get_cell_color(dgv.ColumnHeadersDefaultCellStyle.BackColor);

							wstr = "<TD " + align + " " + width + " height=\"16\" bgcolor=" + color + ">";
							string font_tag = "<FONT size=\"2\" face=\"ＭＳ 明朝\">";

							if (dgv.Columns[i].HeaderText == null)
							{
								ss = " ";
							}
							else
							{
								ss = dgv.Columns[i].HeaderText;
							}
							// "&nbsp" has no trailing semicolon. Text is not HTML-escaped, so any
							// markup in a header is passed through unchanged.
							ss = ss.Replace(" ", "&nbsp"); 
							strm.WriteLine(wstr + font_tag + ss + "</FONT></TD>");

					}
					strm.WriteLine("</TR>");
		
	
					Color first_color;
					// Row 0 is read below, so a grid with no rows skips this loop; it writes no
					// body rows either.
					for (int i = 0; dgv.RowCount > 0 && i < ncol; i++)
					{
						// Body alignment comes from the row 0 cell's own style, so an alignment
						// set on that one cell applies to the whole column; unmapped values keep
						// the header alignment.
						align = get_align(dgv, i, 0);
						if (align == "")
						{
							align = align_tab[i];
						}
						align_tab[i] = align;

						// Column 0 always gets light grey. The other columns take the background
						// colour that the row 0 cell shows, and that one colour is used for the
						// whole column.
						if (i == 0)
						{
							first_color = Color.FromArgb(220, 220, 220);
						}
						else
						{
							first_color = dgv[i, 0].InheritedStyle.BackColor;
						}
						color_tab[i] = get_cell_color(first_color);
					}

					for (int ir = 0; ir < dgv.RowCount; ir++)
					{
						strm.WriteLine("<TR>");

						for (int icol = 0; icol < ncol; icol++)
						{
								align = align_tab[icol];
								width = width_tab[icol];

								wstr = "<TD " + align + " " + width + " height=\"16\" bgcolor=" + color_tab[icol] + ">";
								string font_tag = "<FONT size=\"2\" face=\"ＭＳ 明朝\">";
								// Null or empty values become "&nbsp", so the cell still draws
								// with its border and colour.
								if (dgv[icol, ir].Value == null || dgv[icol, ir].Value.ToString() == "")
								{
									ss = "&nbsp";
								}
								else
								{
									ss = dgv[icol, ir].Value.ToString();
								}

								ss = ss.Replace(" ", "&nbsp"); 
								strm.WriteLine(wstr + font_tag + ss + "</FONT></TD>");

						}
						strm.WriteLine("</TR>");		
					}

				strm.WriteLine("</TBODY>");
			strm.WriteLine("</TABLE>");
			
		}

		private static string[] align_tab;
		private static string[] width_tab;
		private static string[] color_tab;

		/// <summary>
		/// h_flag 1 reads the column's default style; any other value reads row 0's own cell style.
		/// Only the three Middle alignments map to an attribute, and every other value, NotSet
		/// included, returns "".
		/// </summary>
		private static string get_align(DataGridView dgv, int c, int h_flag)
		{
			DataGridViewContentAlignment alignment;
			if (h_flag == 1)
			{
				alignment = dgv.Columns[c].DefaultCellStyle.Alignment;
			}
			else
			{
				alignment = dgv[c, 0].Style.Alignment;
			}

			if (alignment == DataGridViewContentAlignment.MiddleCenter)
			{
				return "align=\"center\"";
			}
			else if (alignment == DataGridViewContentAlignment.MiddleRight)
			{
				return "align=\"right\"";
			}
			else if (alignment == DataGridViewContentAlignment.MiddleLeft)
			{
				return "align=\"left\"";
			}
			return "";

		}
		/// <summary>
		/// Adds 4 pixels to the column width: a 96-pixel column gives width="100".
		/// </summary>
		private static string get_cell_width(DataGridView dgv, int c)
		{
			int size = dgv.Columns[c].Width + 4;
			return "width=\"" + size.ToString() + "\"";
		}

		/// <summary>
		/// Alpha is dropped, each channel becomes two upper-case hex digits, and the quotes are
		/// part of the result: Color.FromArgb(220, 220, 220) gives "#DCDCDC" in quotes.
		/// </summary>
		private static string get_cell_color(Color cl)
		{
			int r = cl.R;
			int g = cl.G;
			int b = cl.B;
			return "\"#" + r.ToString("X2") + g.ToString("X2") + b.ToString("X2") + "\"";

		}

		/// <summary>
		/// An empty directory part, as for a bare file name, becomes the current directory.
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

	}
}
