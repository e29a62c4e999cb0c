/*
 * Lists the engine's reports in a read-only grid, with one row per report plus one for each linked
 * variable beyond the first. Each row shows the variable's name and VID beside its 0-based order.
 * show_data counts rows across every RPID using a short-lived DshReport for each and sizes the
 * grid with InitSet. disp_data then writes the rows, creating a fresh DshReport per ID.
 */
using System.Windows.Forms;
using System.Drawing;

using ValreTec;
using DshEngClass;


namespace PrinoRix
{
	class class_dgv_Report
	{
		/// <summary>
		/// Column indexes into vlist and the grid. Column 0 carries the 1-based report number.
		/// </summary>
		private const int CLM_NAME  = 1;
		private const int CLM_ID    = 2;
		private const int CLM_ORDER = 3;
		private const int CLM_VNAME = 4;
		private const int CLM_VID   = 5;

		//------------------------
		private Form caller;
		private Form f_dgv;
		private DataGridView dgv;

		private int v_index;

		private uint[] id_list;						// REPID
		private string[] name_list;
		private int id_count;

		//----- テーブル関連
		private int MAX_VISIBLE_ROW_COUNT = 40;
		private int CHAR_SIZE = 8;
		private int ROW_HEIGHT = 16;

		private int N_CLM = 6;						//　テーブル列数
		private string[] header = new string[] { "番号", "名前", "ID", "順位", "Link VName", "VID" };
		private DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[] {
			DataGridViewContentAlignment.MiddleCenter,		//	番号
			DataGridViewContentAlignment.MiddleLeft,		//	名前
			DataGridViewContentAlignment.MiddleRight,		//	ID
			DataGridViewContentAlignment.MiddleCenter,		//	順位
			DataGridViewContentAlignment.MiddleLeft,		//	Link VName
			DataGridViewContentAlignment.MiddleRight		// VID
		};
		// 表示列幅
		private int[] clm_size = new int[] {
			5,		// 番号
			28,		// 名前
			6,		// ID
			6,		// 順位
			28,		// Link VName
			6		// VID
		};

		// ----- Dsheng4_DLL API Class
		// RP 情報
		private DshReport rp_class = new DshReport();			// RP 情報

		//　DataGridView操作Class
    	private PrilavelDgv class_dgv = new PrilavelDgv();

		//　フォーム　タイトル
		private string title = "Report - レポート情報一覧表";

		//------------------------
		public class_dgv_Report(Form caller, Form f_dgv, DataGridView dgv, int v_index)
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

			//----- RP ID list 作成
			get_id_list();

			int rows = id_count;
			if (id_count <= 0) {
				// Zero or a negative count still gives one row, but disp_data marks it "---" only
				// for exactly zero.
				rows = 1;				// レポート登録なしの時は行数１で表示
			}
			else {
				// レポート定義されている　変数　ＩＤ　数により行を追加する
				for (int i = 0; i < id_count; i++) {
					rp_class = new DshReport(id_list[i]);
					if (rp_class.v_count > 1) {
						// Example: reports with 2, 0 and 4 variables give 3 + 1 + 3 = 7 rows.
						rows += rp_class.v_count - 1;
					}
					rp_class.Dispose();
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

			// cnt is the next grid row. It advances once per linked variable, or once for a report
			// with none.
			int cnt = 0;
			for (int i = 0; i < id_count; i++) {

				//----- 名前・固定値取得
				rp_class = new DshReport(id_list[i]);

				//----- データ表示
				vlist[0] = (i + 1).ToString();			//	番号
				vlist[CLM_NAME] = rp_class.name;				//	名称
				vlist[CLM_ID] = rp_class.rpid.ToString();		//	ID

				int vid_count = rp_class.v_count;
				int j;
				if (rp_class.v_count == 0) {
					// The three link cells are blanked because vlist would otherwise carry the
					// previous report's variable into this row.
					vlist[CLM_ORDER] = "";
					vlist[CLM_VNAME] = "";
					vlist[CLM_VID] = "";
					class_dgv.PutRowData(cnt, vlist);
					cnt++;
				}
				else {
					for (j = 0; j < vid_count; j++) {		// ---既定された数分表示
						if (j == 0) {
							vlist[CLM_ORDER] = j.ToString();
							vlist[CLM_VNAME] = rp_class.vname_list[j];
							// vname_list and vid_list are read at the same index, so entry j of
							// each describes the same linked variable.
							vlist[CLM_VID] = rp_class.vid_list[j].ToString();
							class_dgv.PutRowData(cnt, vlist);
						}
						else {
							// Rows after the first get only the variable's order, name and VID.
							// The report's number, name and ID cells are not written on those
							// rows.
							class_dgv.PutCellData(CLM_ORDER, cnt, j.ToString());
							class_dgv.PutCellData(CLM_VNAME, cnt, rp_class.vname_list[j]);
							class_dgv.PutCellData(CLM_VID, cnt, rp_class.vid_list[j].ToString());
						}
						cnt++;
					}
				}
				
				//----- 領域開放
				rp_class.Dispose();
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
			// id_count comes from the DshReport built with the field. The lists are allocated and
			// filled only when it is positive.
			id_count = rp_class.id_count;
			if (id_count > 0) {
				id_list = new uint[id_count];
				name_list = new string[id_count];
				rp_class.get_id_list(id_list, name_list, id_count);
			}
			return id_count;
		}

		//----- refresh DGV
		public void refresh_dgv()
		{
			// show_data again, so the rows follow the reports and links defined since the grid
			// was shown.
			show_data();
		}
	}
}
