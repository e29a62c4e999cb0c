/*
 * Lists the engine's collection events in a read-only grid, with one row per event plus one for
 * each linked report beyond the first. show_data walks every CEID twice. The first pass counts
 * rows so that InitSet sizes the grid, and the second, in disp_data, writes them. Each pass
 * creates a DshCE for the ID and disposes it after use.
 */
using System.Windows.Forms;
using System.Drawing;

using ValreTec;
using DshEngClass;


namespace PrinoRix
{
	class class_dgv_CE
	{
		/// <summary>
		/// Column indexes into vlist and the grid. Column 0 is the 1-based event number.
		/// </summary>
		private const int CLM_NAME   = 1;
		private const int CLM_ID     = 2;
		private const int CLM_CEED   = 3;
		private const int CLM_ORDER  = 4;
		private const int CLM_REPORT = 5;

		//------------------------
		private Form caller;
		private Form f_dgv;
		private DataGridView dgv;

		private int v_index;

		private uint[] id_list;						// CEID
		private string[] name_list;
		private int id_count;

		//----- テーブル関連
		private int MAX_VISIBLE_ROW_COUNT = 40;
		private int CHAR_SIZE = 8;
		private int ROW_HEIGHT = 16;

		private int N_CLM = 6;						//　テーブル列数
		private string[] header = new string[] { "番号", "名前", "ID", "CEED", "順位", "Link Report" };
		private DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[] {
			DataGridViewContentAlignment.MiddleCenter,		//	番号
			DataGridViewContentAlignment.MiddleLeft,		//	名前
			DataGridViewContentAlignment.MiddleRight,		//	ID
			DataGridViewContentAlignment.MiddleCenter,		//	CEED
			DataGridViewContentAlignment.MiddleCenter,		//	順位
			DataGridViewContentAlignment.MiddleLeft			//	Link Report
		};
		// 表示列幅
		private int[] clm_size = new int[] {
			5,		// 番号
			28,		// 名前
			6,		// ID
			6,		// CEED
			6,		// 順位
			28		// Link Report
		};

		// ----- Dsheng4_DLL API Class
		// CE 情報
		private DshCE ce_class = new DshCE();			// CE 情報

		//　DataGridView操作Class
    	private PrilavelDgv class_dgv = new PrilavelDgv();

		//　フォーム　タイトル
		private string title = "CE - 収集イベント一覧表";

		//------------------------
		public class_dgv_CE(Form caller, Form f_dgv, DataGridView dgv, int v_index)
		{
			this.caller = caller;
			this.f_dgv = f_dgv;
			this.dgv = dgv;
			this.v_index = v_index;
		}

		//----- DataGridView 表示
		public void show_data()
		{
			f_dgv.Text = this.title;

			//----- EQ 変数 ID list 作成
			get_id_list();

			int rows = id_count;
			if (id_count <= 0) {
				// A count of zero or less still yields one row for the "---" marker.
				rows = 1;				// CE登録なしの時は行数１で表示
			}
			else {
				// Link Report の数により行を追加する
				for (int i = 0; i < id_count; i++) {
					ce_class = new DshCE(id_list[i]);
					if (ce_class.rp_count > 1) {
						// Example: three events with 0, 1 and 3 linked reports give 3 + 2 = 5
						// rows. An event without reports still takes one row.
						rows += ce_class.rp_count - 1;
					}
					ce_class.Dispose();
				}
			}

			//----- DataGridView 初期化
			class_dgv.InitSet(dgv, N_CLM, rows, CHAR_SIZE, ROW_HEIGHT, MAX_VISIBLE_ROW_COUNT);
			class_dgv.SetHeaderColumnSize(clm_size, header);
			class_dgv.SetColumnAlignment(align_list);
			class_dgv.SetColumnHeaderBackColor(formDgv.CLM_HEADER_BACK_COLOR);
			class_dgv.SetColor(Color.White, Color.Black);

			//----- 列ヘッダー描画
			class_dgv.Draw();

			//----- データ表示
			disp_data();

			//----- NO表示部の color 設定
			class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black);

			//----- 表示フォーム　サイズ調整
			adjust_form_size();
		}

		//----- データ表示
		private void disp_data()
		{
			//----- データ数ゼロの時
			if (id_count == 0) {
				class_dgv.PutCellData(0, 0, "---");
				return;
			}

			//----- 指定された情報を取得する
			string[] vlist = new string[N_CLM];

			// cnt is the grid row and runs ahead of i when an event has several reports.
			int cnt = 0;
			for (int i = 0; i < id_count; i++) {

				//----- 名前・固定値取得
				ce_class = new DshCE(id_list[i]);

				//----- データ表示
				vlist[0] = (i + 1).ToString();			//	番号
				vlist[CLM_NAME] = ce_class.name;				//	名称
				vlist[CLM_ID] = ce_class.ceid.ToString();	//	ID
				if (ce_class.enabled)
					vlist[CLM_CEED] = "o";						//	CEED
				else
					vlist[CLM_CEED] = "x";

				int rp_count = ce_class.rp_count;
				int j;
				if (ce_class.rp_count == 0) {
					// Order and report are blanked because vlist is reused across events and would
					// otherwise keep the previous event's values.
					vlist[CLM_ORDER] = "";
					vlist[CLM_REPORT] = "";
					class_dgv.PutRowData(cnt, vlist);
					cnt++;
				}
				else {
					// An event with reports writes a full row carrying its first report. The
					// following rows get only the order and report cells, and their number, name,
					// ID and CEED cells are not written.
					for (j = 0; j < rp_count; j++) {		// ---既定された数分表示
						if (j == 0) {
							// Order is the 0-based position in the event's report list.
							vlist[CLM_ORDER] = j.ToString();
							vlist[CLM_REPORT] = ce_class.rpname_list[j];
							class_dgv.PutRowData(cnt, vlist);
						}
						else {
							class_dgv.PutCellData(CLM_ORDER, cnt, j.ToString());
							class_dgv.PutCellData(CLM_REPORT, cnt, ce_class.rpname_list[j]);
						}
						cnt++;
					}
				}
				
				//----- 領域開放
				ce_class.Dispose();
			}
		}

		//----- 表示フォーム　サイズ調整
		private void adjust_form_size()
		{
			class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
		}

		//----- 変数 A4 ＩＤ list の作成
		private int get_id_list()
		{
			// The ID list comes from the DshCE created with the field. id_list and name_list are
			// allocated and filled only when id_count is positive.
			id_count = ce_class.id_count;
			if (id_count > 0) {
				id_list = new uint[id_count];
				name_list = new string[id_count];
				ce_class.get_id_list(id_list, name_list, id_count);
			}
			return id_count;
		}

		//----- refresh DGV
		public void refresh_dgv()
		{
			// show_data again, so the rows follow the reports linked since the grid was shown.
			show_data();
		}
	}
}
