/*
 * Wraps a WinForms DataGridView that has a fixed column count and a tracked row count. It sets up
 * the grid's layout and gives index-checked access to cell text, colours, fonts and alignment.
 * InitSet must run first, either directly or through the six-argument constructor: it records the
 * sizes, allocates the per-column arrays, reads screen and scroll-bar metrics into static fields,
 * and sets the state flag that the checked methods test before touching the grid. Callers then
 * supply column widths, headers and alignments, and Draw applies them and sizes the grid to its
 * columns and visible rows. Row insert, append and remove keep row_count in step with the grid,
 * and AdjustFormSize fits the host form around the grid.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Runtime.InteropServices ;
using System.IO;
using System.Diagnostics;

namespace ValreTec
{
    public class PrilavelDgv
    {
        //  ＯＳバージョン定義
        public struct OSVERSIONINFO
        {
            /// <summary>
            /// Fields follow the Win32 OSVERSIONINFO layout in order and type, because GetVersionEx
            /// fills this struct by reference; reordering them would misplace the values read back.
            /// </summary>
            public Int32 dwOSVersionInfoSize;
            public Int32 dwMajorVersion;
            public Int32 dwMinorVersion;
            public Int32 dwBuildNumber;
            public Int32 dwPlatformId;
            /// <summary>
            /// ByValTStr with SizeConst 128 makes the string an inline fixed buffer, so
            /// Marshal.SizeOf includes it when GetOsVersion fills dwOSVersionInfoSize.
            /// </summary>
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
            public string szCSDVersion;
        }
        /// <summary>
        /// GetOsVersion ignores the returned value; if the struct comes back unfilled, both version
        /// fields read as 0 and OS_VERSION becomes 0.
        /// </summary>
        [DllImport("kernel32.Dll", SetLastError = false)]
        public static extern Int16 GetVersionEx(ref OSVERSIONINFO o);
        // Windows XP は 5.1
        // Windows Vista/Server 2008 は 6.0
        // Windows 7/Server 2008 R2 は 6.1
        // Windows Server 2003 は 5.2

        public const int WIN_XP = 0x0501;       // 1281
        /// <summary>
        /// Each constant is major * 256 + minor, the same encoding GetOsVersion uses for
        /// OS_VERSION; for example 6 * 256 + 1 = 1537 for WIN_7.
        /// </summary>
        public const int WIN_VISTA = 0x0600;    // 1536
        public const int WIN_7 = 0x0601;        // 1537
        public const int WIN_8 = 0x0602;        // 1538

        /// <summary>
        /// Only the combination of dll_type equal to EVAL_TYPE and valid being false sends InitSet
        /// into trial_msg.
        /// </summary>
        private const int EVAL_TYPE = 1;
        private const int PRODUCT_TYPE = 0;
        /// <summary>
        /// These are the starting values of row_count, row_view_size and row_height, and ROW_HEIGHT
        /// also replaces a non-positive height passed to InitSet.
        /// </summary>
        private const int DEFAULT_ROWS = 40;
        private const int ROW_HEIGHT = 16;

        /// <summary>
        /// Shorthand values for callers building the array passed to SetColumnAlignment.
        /// </summary>
        public const DataGridViewContentAlignment ALIGN_CENTER = DataGridViewContentAlignment.MiddleCenter;
        public const DataGridViewContentAlignment ALIGN_LEFT = DataGridViewContentAlignment.MiddleLeft;
        public const DataGridViewContentAlignment ALIGN_RIGHT = DataGridViewContentAlignment.MiddleRight;

        // products
        public static int OS_MajorVersion = 5 ;      // Major version
        public static int OS_MinorVersion = 1 ;      // Minor version
        /// <summary>
        /// These start at the XP values and are overwritten by GetOsVersion on every InitSet call;
        /// being static, all instances share them.
        /// </summary>
        public static int OS_VERSION = WIN_XP;       //  MajorVersion * 256 + MinorVersion

        private static int dll_type = EVAL_TYPE;
        private static string VersionNo = "PrilavelGdvLib.dll : V-1.00 - 2013.5.28";
        /// <summary>
        /// GetVersionNo and GetSerialNo return these strings unchanged.
        /// </summary>
        private static string SerialNo = "1369721151";
        /// <summary>
        /// Starts true, and this class only ever assigns true, so InitSet reaches trial_msg only if
        /// valid is false at that point.
        /// </summary>
        private static bool valid = true;
        //MOD-ST 2016.1.1
        public static int W_V_SCROLL_BAR = 17;   //  横スクロールバーの高さ (SystemInformation)
        public static int H_V_SCROLL_BAR = 17;   //  縦スクロールバーの幅　 (SystemInformation)
        /// <summary>
        /// These stay 0 until the first InitSet and are refreshed on each later call, shared by all
        /// instances.
        /// </summary>
        public static int CAPTION_HEIGHT = 0;    //　　フォームキャプションの高さ (SystemInformation)
        public static int SCREEN_WORK_WIDTH = 0; //　　スクリーンワーキングエリア幅（実装可能なスクリーン領域）
        public static int SCREEN_WORK_HEIGHT = 0;//　　スクリーンワーキングエリア高さ  
        //MOD-ED 2016.1.1
        //MOD-ST 2017.1.1
        public static int MENU_BAR_HEIGHT = 24;  // メニューバーの高さ
        /// <summary>
        /// AdjustFormSize adds these heights plus one pixel each when the caller asks for a menu
        /// bar or a status bar.
        /// </summary>
        public static int STATUS_BAR_HEIGHT = 22; // ステータスバーの高さ

        //MOD-ED 2017.1.1

        public DataGridView dgv;
        /// <summary>
        /// column_count fixes the length of the three per-column arrays. row_count mirrors the
        /// grid's row count and bounds every row index check. row_view_size caps how many rows Draw
        /// makes visible before adding scroll-bar width.
        /// </summary>
        private int column_count = 1;
        private int row_count = DEFAULT_ROWS;
        public int row_view_size = DEFAULT_ROWS;
        private int row_height = ROW_HEIGHT;

        /// <summary>
        /// SetColor only stores these; they take effect in later Draw, InsertRow, AppendRow,
        /// restore and PutRowData calls.
        /// </summary>
        private Color back_color = Color.White;
        private Color fore_color = Color.Black;
        /// <summary>
        /// Pixels per width unit; Draw multiplies each clm_size_list entry by it.
        /// </summary>
        private int char_size = 8;

        /// <summary>
        /// Reset to Arial 8 by InitSet; SetCellFontStyle falls back to it when a cell has no font
        /// of its own.
        /// </summary>
        private Font font ;
        private int[] clm_size_list ;
        private string[] header_list ;
        private DataGridViewContentAlignment[] align_list ;
        /// <summary>
        /// Set only by InitSet; until then every checked method returns false or -1 without
        /// touching dgv.
        /// </summary>
        private bool state ;

        /// <summary>
        /// A single-row snapshot written by save_row_info and read by restore_row_info, so each
        /// save must be followed by its restore with no other save in between.
        /// </summary>
        int prev_row;
        string[] prev_data;
        Font[]   prev_font;
        DataGridViewContentAlignment[] prev_align;

        /// <summary>
        /// Relative paths, so they resolve against the process's current working directory.
        /// </summary>
        private string TRIAL_FILE = "PrilavelDgvTrial.txt" ;
        private string TRIAL_MSG_PROG = "PrilavelDgvTrial.exe" ;
        
        //  ＯＳバージョン情報取得
        private static void GetOsVersion()
        {
            OSVERSIONINFO o = new OSVERSIONINFO();
            // The size field must be set before the call, since GetVersionEx reads it to know
            // which struct layout it was given.
            o.dwOSVersionInfoSize = Marshal.SizeOf(typeof(OSVERSIONINFO));
            GetVersionEx(ref o);
            OS_MajorVersion = o.dwMajorVersion;
            OS_MinorVersion = o.dwMinorVersion;
            // For example, major 6 and minor 1 give 6 * 256 + 1 = 1537, which equals WIN_7.
            OS_VERSION = OS_MajorVersion * 256 + OS_MinorVersion;
        }  
        //  MOD-ED 2016.1.1

        public static string GetVersionNo()
        {
            return VersionNo;
        }
        public static string GetSerialNo()
        {
            return SerialNo;
        }

        //---------- constructor
        public PrilavelDgv()
        {
        }

        /// <summary>
        /// max_disp_row becomes row_view_size. The bool from InitSet is discarded here, so a failed
        /// initialisation leaves state false and later calls are refused.
        /// </summary>
        public PrilavelDgv(DataGridView dgv, int clm_count, int row_count, int char_size, int row_height, int max_disp_row)
        {
            InitSet(dgv, clm_count, row_count, char_size, row_height, max_disp_row);
        }

        //---------- trial message
        private int trial_msg()
        {
            // Without the helper program the method returns -1, which makes InitSet return false.
            if ( !File.Exists(TRIAL_MSG_PROG)){
                MessageBox.Show("ValreTec.dll は使えません。");
                return -1 ;
            }

            string datestr;
            DateTime dt = DateTime.Now;
            // The "d" format is the current culture's short date, so the stored line matches only
            // when written and read under the same culture settings.
            datestr = dt.ToString("d");
            
            bool file_exist = false;
            // Only the first line is compared with today's date, so the helper is launched at most
            // once per day while the file can be written.
            if ( File.Exists(TRIAL_FILE) ){
                StreamReader sr = new StreamReader(TRIAL_FILE);
                string s ;
                if ((s = sr.ReadLine()) != null ){
                    if ( s == datestr ){
                        file_exist = true ;
                    }
                    sr.Close();
                }
            }

            if ( !file_exist ){
                // The date is written before the helper starts, so a second InitSet on the same
                // day finds it and skips the launch.
                StreamWriter sw = new StreamWriter(TRIAL_FILE);
                sw.WriteLine(datestr);
                sw.Close();

                { 
                    Process proc = new Process();
                    proc.StartInfo.FileName = TRIAL_MSG_PROG ;
                    proc.StartInfo.Arguments = "" ;
                    proc.Start();
                }
            }
            return 0 ;
        }
        //---------- initialize
        public bool InitSet(DataGridView dgv, int clm_count, int row_count, int char_size, int row_height, int row_view_size)
        {
            // Refreshes the static version fields on every call, which AdjustFormSize's Windows 7
            // check depends on.
            GetOsVersion();         //MOD - 2016.1.1
            if ( (dll_type == EVAL_TYPE) && (!valid) ){
                if (trial_msg() < 0) return false;
                valid = true;
            }
            //　MOD-ST　2016.1.1
            CAPTION_HEIGHT      = SystemInformation.CaptionHeight;
            // Screen and scroll-bar metrics are re-read on each call, so they follow the current
            // display settings.
            W_V_SCROLL_BAR      = SystemInformation.HorizontalScrollBarHeight; 
            H_V_SCROLL_BAR      = SystemInformation.VerticalScrollBarWidth; 
            Rectangle desk      = Screen.PrimaryScreen.WorkingArea;
            SCREEN_WORK_WIDTH   = desk.Width ;
            SCREEN_WORK_HEIGHT  = desk.Height;
            //　MOD-ED　2016.1.1

            // OK at the first time only
            this.dgv = dgv;

            column_count = clm_count;
            this.row_count = row_count;
            this.char_size = char_size;
            // A zero or negative height becomes 16.
            if (row_height <= 0) row_height = ROW_HEIGHT;
            this.row_height = row_height;
            this.row_view_size = row_view_size;

            // The arrays are reallocated on each call, so widths, headers and alignments set
            // earlier are lost and must be set again before Draw.
            clm_size_list = new int[column_count];
            header_list = new string[column_count];
            align_list = new DataGridViewContentAlignment[column_count];

            state = true;
            // The font is only stored here; dgv.Font changes only through SetFont.
            font = new Font("Arial", 8);
            return true;
        }

        //---------- set header columns size
        public bool SetHeaderColumnSize(int[] clm_size_list, string[] header_list)
        {
            if (!state) return false;
            // Both arrays must have exactly column_count entries. They are copied element by
            // element, so the caller may reuse its arrays afterwards.
            if (header_list.Count() != column_count) return false;
            if (clm_size_list.Count() != column_count) return false;

            for (int i = 0; i < column_count; i++)
            {
                this.clm_size_list[i] = clm_size_list[i];
                this.header_list[i] = header_list[i];
            }

            return true;
        }

        //---------- set column alignment
        public bool SetColumnAlignment(DataGridViewContentAlignment[] align_list)
        {
            if (!state) return false;
            // The array length must equal column_count; entries never set stay at the enum's zero
            // value, NotSet.
            if (align_list.Count() != column_count) return false;

            for (int i = 0; i < column_count; i++)
            {
                this.align_list[i] = align_list[i];
            }

            return true;
        }

        //---------- set back color
        public void SetColor(Color back_color, Color fore_color)
        {
            this.back_color = back_color;
            this.fore_color = fore_color;
        }

        //---------- set font
        public bool SetFont(Font font)
        {
            // This sets the grid's own font. Draw raises the row height from dgv.Font.Height, so
            // calling SetFont before Draw lets rows grow to fit the text.
            if ( !state ) return false;

            this.font = font;
            dgv.Font = this.font;
            return true;
        }

        //---------- draw (non graphical)
        public bool Draw()
        {
            if (!state) return false;

            // Row headers are hidden here, so the row-header colour setters below have a visible
            // effect only if the caller shows them again.
            dgv.RowHeadersVisible = false;

            // --- colunm set
            dgv.ColumnCount = column_count;
            // Assigning RowCount creates the rows that the index loops below address.
            dgv.RowCount = row_count;

            // Widths are summed in units and scaled once. For example, sizes {10, 6} with
            // char_size 8 give columns of 80 and 48 pixels, and a grid width of 128 + 2 + 1 = 131.
            int w = 0;
            for (int i = 0; i < column_count; i++)
            {
                w += clm_size_list[i];
                dgv.Columns[i].Width = clm_size_list[i] * char_size;
                dgv.Columns[i].HeaderText = header_list[i];
                dgv.Columns[i].HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter;
                // align_list is allocated with column_count entries in InitSet, so this holds
                // whenever there are columns, and unset entries apply NotSet.
                if (align_list.Count() > 0)
                {
                    dgv.Columns[i].DefaultCellStyle.Alignment = align_list[i];
                }
                dgv.Columns[i].SortMode = DataGridViewColumnSortMode.NotSortable;
            }
            w *= char_size;
            dgv.Width = w + column_count + 1;

            // --- row set
            // Under Mono a cell draws only whole lines of text inside its height less 2 pixels, so a
            // row lower than the grid font's line plus 2 would show no text at all.
            if (row_height < dgv.Font.Height + 2) row_height = dgv.Font.Height + 2;
            // row_height may be raised permanently here, so later Draw calls and the height
            // calculation below use the raised value.
            for (int i = 0; i < row_count; i++)
            {
                dgv.Rows[i].Height = row_height;

                for (int j = 0; j < column_count; j++)
                {
                    dgv[j, i].Style.BackColor = this.back_color;
                }
            }

            // For example, row_count 40, row_view_size 20 and row_height 16 give n = 20 and a
            // height of 21 * 16 + 6 = 342, with the scroll-bar width added to the grid width.
            int n = row_count ;
            if ( row_count > row_view_size ){
                n = row_view_size ;
                dgv.Width += W_V_SCROLL_BAR ;
            }
            dgv.Height = (n + 1) * row_height + 6;
            return true;
        }

        //---------- set row header color ( back color )
        public bool SetRowHeaderBackColor(Color cl)
        {
            if (!state) return false;

            // Headers ignore style colours while visual styles are enabled, so each header colour
            // setter switches them off first.
            dgv.EnableHeadersVisualStyles = false;
            dgv.RowHeadersDefaultCellStyle.BackColor = cl;
            return true;
        }

        //---------- set row header color ( fore color )
        public bool SetRowHeaderForeColor(Color cl)
        {
            if (!state) return false;

            dgv.EnableHeadersVisualStyles = false;
            dgv.RowHeadersDefaultCellStyle.ForeColor = cl;
            return true;
        }


        //---------- set column header color ( back color )
        public bool SetColumnHeaderBackColor(Color cl)
        {
            if (!state) return false;

            dgv.EnableHeadersVisualStyles = false;
            dgv.ColumnHeadersDefaultCellStyle.BackColor = cl;
            return true;
        }

        //---------- set column header color ( fore color ) 
        public bool SetColumnHeaderForeColor(Color cl)
        {
            if (!state) return false;

            dgv.EnableHeadersVisualStyles = false;
            dgv.ColumnHeadersDefaultCellStyle.ForeColor = cl;
            return true;
        }

        //---------- set column color
        // column : 0 - column_count-1
        public bool SetColumnColor(int clm, Color back_color, Color fore_color)
        {
            if (!state) return false;
            // Colours only the rows counted in row_count, and overrides any per-cell colours in
            // that column.
            if ((clm < 0) || (clm >= column_count)) return false;

            for (int i = 0; i < row_count; i++)
            {
                dgv[clm, i].Style.BackColor = back_color;
                dgv[clm, i].Style.ForeColor = fore_color;
            }

            return true;
        }

        //---------- set row color
        // row : 0 - (row-count-1) 
        public bool SetRowColor(int row, Color back_color, Color fore_color)
        {
            if (!state) return false;
            if ((row < 0) || (row >= row_count)) return false;

            for (int i = 0; i < column_count; i++)
            {
                dgv[i, row].Style.BackColor = back_color;
                dgv[i, row].Style.ForeColor = fore_color;
            }
            return true;
        }

        //---------- insert row 
        public bool InsertRow(int row, string[] data_list)
        {
            if (!state) return false;
            // The target must be an existing row, so a row cannot be added at the end this way;
            // AppendRow covers that case.
            if ((row < 0) || (row >= row_count)) return false;

            // The count grows before PutRowData so that its bound check accepts the new index.
            row_count++;
            {
                dgv.Rows.Insert(row, 1);
            }
            PutRowData(row, data_list);
            for (int i = 0; i < column_count; i++)
            {
                dgv[i, row].Style.BackColor = this.back_color;
                dgv[i, row].Style.ForeColor = this.fore_color;
            }
            return true;
        }


        /// <summary>
        /// Saves the text, per-cell font and alignment of one row; colours are not saved, and
        /// restore_row_info repaints them with the defaults.
        /// </summary>
        private void save_row_info(int row)
        {
            prev_row = row;
            prev_data = new string[column_count];
            prev_font = new Font[column_count];
            prev_align = new DataGridViewContentAlignment[column_count];

            GetRowData(prev_row, prev_data);
            for (int i = 0; i < column_count; i++)
            {
                prev_font[i] = dgv[i, prev_row].Style.Font;
                prev_align[i] = dgv[i, prev_row].Style.Alignment;
            }
        }

        /// <summary>
        /// Writes the saved text back, resets the row's colours to the defaults, and reapplies the
        /// saved fonts and alignments.
        /// </summary>
        private void restore_row_info(int prev_row)
        {
            PutRowData(prev_row, prev_data);
            for (int i = 0; i < column_count; i++)
            {
                dgv[i, prev_row].Style.BackColor = this.back_color;
                dgv[i, prev_row].Style.ForeColor = this.fore_color;
                dgv[i, prev_row].Style.Font = prev_font[i];
                dgv[i, prev_row].Style.Alignment = prev_align[i];
            }

        }

        //---------- append row
        public bool AppendRow(string[] data_list)
        {
            // The current last row's text, fonts and alignment are saved before the new row is
            // added and written back afterwards, with its colours reset to the defaults.
            if (!state) return false;

            int prev_row = row_count - 1;
            save_row_info(row_count - 1);

            row_count++;
            {
                dgv.Rows.Add(1);
            }
            int row = row_count - 1;
            PutRowData(row, data_list);
            for (int i = 0; i < column_count; i++)
            {
                dgv[i, row].Style.BackColor = this.back_color;
                dgv[i, row].Style.ForeColor = this.fore_color;
            }
            restore_row_info(prev_row);

            return true;
        }

        //---------- remove row
        public bool RemoveRow(int row)
        {
            if (!state) return false;

            // At least one row must remain, so removing from a one-row grid is refused.
            if (row_count <= 1) return false;  // Not Permit All-Remove row  ?
            if (row < 0 || row >= row_count) return false;

            // When the grid holds exactly row_count rows, for example 5 rows with row 4 requested,
            // row 3 is saved, grid index 3 is removed, and the saved content is written onto the
            // new last row, index 3.
            if (row == (row_count - 1))
            {
                save_row_info(row_count - 2);

                dgv.Rows.RemoveAt(row - 1);

                restore_row_info(dgv.RowCount - 1);
            }
            else
            {
                dgv.Rows.RemoveAt(row);
            }
            // The count is decremented only after the grid change, so the checks above use the
            // count from before the removal.
            row_count--;

            return true;
        }

        //---------- set whole row data (PutRowData - V-2.11)
        public bool PutRowData(int row, string[] data)
        {
            if (!state) return false;
            if (row < 0 || row >= row_count) return false;

            int count = column_count;
            // A shorter array fills only its own length and leaves the remaining cells untouched;
            // extra entries are ignored. Each written cell also gets the default fore colour,
            // replacing any per-cell colour.
            if (data.Count() < count)
            {
                count = data.Count();
            }

            for (int i = 0; i < count; i++)
            {
                dgv[i, row].Value = data[i];
                dgv[i, row].Style.ForeColor = this.fore_color;
            }
            return true;
        }

        //---------- get whole row data  (GetRowData - V-2.11)
        public int GetRowData(int row, string[] data)
        {
            if (!state) return -1;
            if (row < 0 || row >= row_count) return -1;

            int count = column_count;
            if (data.Count() < count)
            {
                count = data.Count();
            }

            for (int i = 0; i < count; i++)
            {
                // Null cells read as "". The return value is the number of cells copied, so 3
                // columns with a 2-element array return 2.
                data[i] = (dgv[i, row].Value == null) ? "" : dgv[i, row].Value.ToString();
            }

            return count;
        }

        //---------- set whole column data  (PutColumnData - V-2.26)
        public bool PutColumnData(int clm, string[] data)
        {
            if (!state) return false;
            if (clm < 0 || clm >= column_count) return false;

            // Same clipping as PutRowData, but along the column: at most row_count cells are
            // written, each with the default fore colour.
            int count = row_count;
            if (data.Count() < count)
            {
                count = data.Count();
            }

            for (int i = 0; i < count; i++)
            {
                dgv[clm, i].Value = data[i];
                dgv[clm, i].Style.ForeColor = this.fore_color;
            }
            return true;
        }

        //---------- get whole column data (GetColumnData - V-2.29)
        public int GetColumnData(int column, string[] data)
        {
            if (!state) return -1 ;
            if (column < 0 || column >= column_count) return -1;

 
            int count = row_count;
            if (data.Count() < count)
            {
                count = data.Count();
            }

            for (int i = 0; i < count; i++)
            {
                data[i] = (dgv[column, i].Value == null) ? "" : dgv[column, i].Value.ToString();
            }

            return count;
        }

        //---------- check cell position 
        private bool check_cell_pos(int column, int row)
        {
            // Shared guard for the single-cell accessors: it needs InitSet to have run and both
            // indices inside the tracked counts.
            if (!state) return false ;
            if (column < 0 || column >= column_count) return false;
            if (row < 0 || row >= row_count) return false;
            return true;
        }
       

        //---------- set data in a cell
        public bool PutCellData(int column, int row, string data)
        {
            if (!check_cell_pos(column, row)) return false;

            // Unlike PutRowData, this leaves the cell's fore colour unchanged.
            dgv[column, row].Value = data;
            return true;
        }

        //---------- get data in a cell
        public bool GetCellData(int column, int row, ref string data)
        {
            if (!check_cell_pos(column, row)) return false;

            if (dgv[column, row].Value == null) data = "";
            else data = dgv[column, row].Value.ToString();
            return true;
        }

        //---------- set a fore color in a cell
        public bool SetCellForeColor(int column, int row, Color cl)
        {
            if (!check_cell_pos(column, row)) return false;

            dgv[column, row].Style.ForeColor = cl;
            return true;
        }

        //---------- get a fore color in a cell
        public bool GetCellForeColor(int column, int row, ref Color cl)
        {
            if (!check_cell_pos(column, row)) return false;

            cl = dgv[column, row].Style.ForeColor;
            return true;
        }

        //---------- set a back color in a cell
        public bool SetCellBackColor(int column, int row, Color cl)
        {
            if (!check_cell_pos(column, row)) return false;

            dgv[column, row].Style.BackColor = cl;
            return true;
        }

        //---------- get a back color  in a cell
        public bool GetCellBackColor(int column, int row, ref Color cl)
        {
            if (!check_cell_pos(column, row)) return false;

            cl = dgv[column, row].Style.BackColor;
            return true;
        }

        //---------- set font for a cell
        public bool SetCellFont(int column, int row, string name, int size)
        {
            if (!check_cell_pos(column, row)) return false;

            // A new Font object is created for each call.
            dgv[column, row].Style.Font = new Font(name, size);

            return true;
        }

        //---------- set font style for a cell
        public bool SetCellFontStyle(int column, int row, FontStyle s)
        {
            if (!check_cell_pos(column, row)) return false;

            // The family and size are kept and the whole style is replaced rather than combined,
            // so passing Bold to an italic cell gives plain bold.
            Font f = dgv[column, row].Style.Font;
            Font new_font;

            if (f != null)
            {
                new_font = new Font(f.Name, f.Size, s);
            }
            else
            {
                new_font = new Font(font.Name, font.Size, s);
            }

            dgv[column, row].Style.Font = new_font;
            return true;
        }

        //---------- set alignment for a cell
        public bool SetCellAlignment(int column, int row, DataGridViewContentAlignment align)
        {
            if (!check_cell_pos(column, row)) return false;

            dgv[column, row].Style.Alignment = align;

            return true;
        }

        //---------- clear all data
        public bool ClearAllData()
        {
            if (!state) return false;

            // This loops over the grid's own row and column counts rather than row_count. It
            // writes "" rather than null and leaves styles unchanged.
            for (int i = 0; i < dgv.RowCount; i++)
            {
                for (int j = 0; j < dgv.ColumnCount; j++)
                {
                    dgv[j, i].Value = "";
                }
            }
            return true;
        }

        //---------- adjust form size (no m/b, no s/b)
        public void AdjustFormSize(Form f_dgv, int dx, int dy)
        {
            // dx and dy are the margins on each side. For example, a 131 by 342 grid with margins
            // of 10 and a caption of 23 gives a form of 151 by 342 + 20 + 24 = 386.
            dgv.Location = new Point(dx, dy);
            f_dgv.Width = dgv.Width + dx * 2 ;
            f_dgv.Height = dgv.Height + dy * 2 + (SystemInformation.CaptionHeight+1); 
        }

        //---------- adjust form size (with m/b and/or s/b)
        public void AdjustFormSize(Form f_dgv, int dx, int dy, bool menu_bar, bool status_bar)
        {
            AdjustFormSize(f_dgv, dx, dy);
            if (menu_bar)
            {
                // The grid moves down by the menu bar height and the form grows by the same
                // amount, so the bottom margin stays unchanged.
                dgv.Top += (MENU_BAR_HEIGHT+1);
                f_dgv.Height += (MENU_BAR_HEIGHT+1);
            }
            if (status_bar)
            {
                f_dgv.Height += (STATUS_BAR_HEIGHT+1);
            }

            // Matches only when OS_VERSION is 1537, which depends on InitSet having run
            // GetOsVersion; the form then grows by 8 pixels in height and 12 in width.
            if ((OS_VERSION == WIN_7) || (OS_VERSION == WIN_7))
            {
                f_dgv.Height += 8;  // MOD 2016.1.1
                f_dgv.Width += 12;
            }
        }
        
    }
}
