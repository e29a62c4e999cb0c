/*
 * Fills a read-only grid on a separate form with one row per alarm registered in the engine:
 * number, name, ALID, enabled mark, ALCD and ALTX. show_data reads the ID list and sizes the grid
 * through PrilavelDgv for that many rows, at least one. It then writes the rows, colours the
 * number column and fits the form. refresh_dgv rewrites the rows into the existing grid from the
 * ID list read earlier, so alarms added later appear only after show_data runs again.
 */
using System.Windows.Forms;
using System.Drawing;

using ValreTec;
using DshEngClass;


namespace PrinoRix
{
	class class_dgv_Alarm
	{
		/// <summary>
		/// Column indexes into each row array. Column 0 holds the 1-based row number.
		/// </summary>
		private const int CLM_NAME = 1;
		private const int CLM_ID   = 2;
		private const int CLM_ALED = 3;
		private const int CLM_ALCD = 4;
		private const int CLM_ALTX = 5;

		//------------------------
		private Form caller;
		private Form f_dgv;
		private DataGridView dgv;

		private int v_index;

		private uint[] id_list;						// アラーム ID
		private string[] name_list;
		private int id_count;

		//----- テーブル関連
		private int MAX_VISIBLE_ROW_COUNT = 40;
		private int CHAR_SIZE = 8;
		private int ROW_HEIGHT = 16;

		private int N_CLM = 6;						//　テーブル列数
		private string[] header = new string[] { "番号", "名前", "ID", "ALED", "ALCD", "ALTX" };
		private DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[] {
			DataGridViewContentAlignment.MiddleCenter,		//	番号
			DataGridViewContentAlignment.MiddleLeft,		//	名前
			DataGridViewContentAlignment.MiddleRight,		//	ID
			DataGridViewContentAlignment.MiddleCenter,		//	ALED
			DataGridViewContentAlignment.MiddleRight,		//	ALCD
			DataGridViewContentAlignment.MiddleLeft			//	ALTX
		};
		// 表示列幅
		private int[] clm_size = new int[] {
			5,		// 番号
			28,		// 名前
			6,		// ID
			6,		// ALED
			6,		// ALCD
			50		// ALTX
		};

		// ----- Dsheng4_DLL API Class
		// アラーム情報
		private DshAlarm al_class = new DshAlarm();

		//　DataGridView操作Class
    	private PrilavelDgv class_dgv = new PrilavelDgv();

		//　フォーム　タイトル
		private string title = "Alarm - アラーム情報一覧表";

		//------------------------
		public class_dgv_Alarm(Form caller, Form f_dgv, DataGridView dgv, int v_index)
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
			// A negative id_count also gives one row, but disp_data writes "---" only when the
			// count is exactly zero.
			if (id_count <= 0) {
				// With no alarms one row is still made, so disp_data has a cell to mark with
				// "---".
				rows = 1;				// アラーム登録なしの時は行数１で表示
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

			//----- 指定された変数種別に従って取得する
			string[] vlist = new string[N_CLM];

			int count = 0;
			for (int i = 0; i < id_count; i++) {

				//----- 名前・固定値取得
				al_class = new DshAlarm(id_list[i]);

				//----- データ表示
				vlist[0] = (i + 1).ToString();			//	番号
				vlist[CLM_NAME] = al_class.name;				//	名前
				vlist[CLM_ID] = al_class.alid.ToString();		//	ID
				if (al_class.enabled)
					vlist[CLM_ALED] = "o";						//	ALED
				else
					vlist[CLM_ALED] = "x";

				vlist[CLM_ALCD] = al_class.alcd.ToString();		//	ALCD
				vlist[CLM_ALTX] = al_class.altx;					//	ALTX

				// count advances with i, so grid row r shows the alarm at id_list[r].
				class_dgv.PutRowData(count, vlist);
				count++;

				//----- 領域開放
				al_class.Dispose();
			}
		}

		//----- 表示フォーム　サイズ調整
		private void adjust_form_size()
		{
			class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
		}

		//----- 変数 ＩＤ list の作成
		private int get_id_list()
		{
			// id_count comes from the DshAlarm created with the field. The lists are allocated and
			// filled only when it is positive, so with zero they keep whatever they held before.
			id_count = al_class.id_count;
			if (id_count > 0) {
				id_list = new uint[id_count];
				name_list = new string[id_count];
				al_class.get_id_list(id_list, name_list, id_count);
			}
			return id_count;
		}

		//----- refresh DGV
		public void refresh_dgv()
		{
			class_dgv.ClearAllData();
			disp_data();
		}
	}
}
