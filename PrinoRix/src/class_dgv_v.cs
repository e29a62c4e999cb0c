using System.Windows.Forms;
using System.Drawing;

using ValreTec;
using DshEngClass;


namespace PrinoRix
{
	class class_dgv_v
	{
		private const int CLM_NAME = 1;
		private const int CLM_ID   = 2;
		private const int CLM_FMT  = 3;
		private const int CLM_VAL  = 4;

		//------------------------
		private Form caller;
		private Form f_dgv;
		private DataGridView dgv;

		/// <summary>
		/// Picks both the title and the variable list: 0 EC, 1 SV, 2 DV, 3 V. Any other value
		/// breaks the title lookup in show_data.
		/// </summary>
		private int v_index;

		private uint[] id_list;						// EC 変数 ID
		private string[] name_list;
		private int v_count;

		//----- テーブル関連
		private int MAX_VISIBLE_ROW_COUNT = 40;
		private int CHAR_SIZE = 8;
		private int ROW_HEIGHT = 16;

		private int N_CLM = 5;						//　テーブル列数
		private string[] header = new string[] { "番号", "名前", "ID", "ﾌｫｰﾏｯﾄ", "  値" };
		private DataGridViewContentAlignment[] align_list = new DataGridViewContentAlignment[] {
			DataGridViewContentAlignment.MiddleCenter,		//	番号
			DataGridViewContentAlignment.MiddleLeft,		//	名前
			DataGridViewContentAlignment.MiddleRight,		//	ID
			DataGridViewContentAlignment.MiddleCenter,		//	フォーマット
			DataGridViewContentAlignment.MiddleLeft			//	値
		};
		// 表示列幅
		private int[] clm_size = new int[] {
			5,		// 番号
			28,		// 名前
			6,		// ID
			6,		// フォーマット
			48		// 値
		};

		// ----- Dsheng4_DLL API Class
		private DshV v_class = new DshV();				// V 情報

		//　DataGridView操作Class
    	private PrilavelDgv class_dgv = new PrilavelDgv();

		//　フォーム　タイトル
		private string[] title = new string[] {
			"EC - 装置定数一覧表",						// index = 0
			"SV - 装置状態変数一覧表",					// index = 1
			"DVVAL - 装置データ変数一覧表",				// index = 2
			"V  - 装置変数"								// index = 3
		};

		//------------------------
		public class_dgv_v(Form caller, Form f_dgv, DataGridView dgv, int v_index)
		{
			this.caller = caller;
			this.f_dgv = f_dgv;
			this.dgv = dgv;
			this.v_index = v_index;
		}

		//----- DataGridView 表示
		public void show_data()
		{
			//----- フォーム　タイトル変更
			f_dgv.Text = this.title[v_index];

			//----- EQ 変数 ID list 作成
			get_v_list();

			// With no variables one row is kept for the "---" marker.
			int rows = v_count;
			if (v_count <= 0) {
				rows = 1;				// EC変数０の時は行数１で表示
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

			//----- 表示フォーム　サイズ調整
			adjust_form_size();

			//----- NO表示部の color 設定
			class_dgv.SetColumnColor(0, formDgv.CLM0_BACK_COLOR, Color.Black);
		}

		//----- データ表示
		private void disp_data()
		{
			/*----- データ表示
			 *
			 *	index	0 : EC 変数表示
			 *			1 : SV 変数表示
			 *			2 : DVVAL 変数表示
			 *			3 : V 変数表示
			 */
			//----- データ数ゼロの時
			if (v_count == 0) {
				class_dgv.PutCellData(0, 0, "---");
				return;
			}

			//----- 指定された変数種別に従って取得する
			DshV variable = null;

			string[] vlist = new string[N_CLM];

			int i;
			for (i = 0; i < v_count; i++) {

				//----- 名前・固定値取得
				variable = new DshV(id_list[i]);

				//----- データ表示
				vlist[0] = (i + 1).ToString();
				vlist[CLM_NAME] = variable.name;
				vlist[CLM_ID] = variable.id.ToString();
				// The format column and the value text both come from variable.format, so each value is
				// converted using its own format.
				vlist[CLM_FMT] = HSMS.get_ic_name(variable.format);
				vlist[CLM_VAL] = DshLib.ptr_to_string(variable.value, variable.format);

				class_dgv.PutRowData(i, vlist);

				//----- 領域開放
				variable.Dispose();
			}
		}

		//----- 表示フォーム　サイズ調整
		private void adjust_form_size()
		{
			class_dgv.AdjustFormSize(f_dgv, 2, 0, true, false);
		}

		//----- 変数 ＩＤ list の作成
		private int get_v_list()
		{
			// An index outside 0..3 matches no case, so v_count and the lists keep their earlier
			// values.
			switch (v_index) {
				//----- EC 変数
				case formDgv.XDGV_EC:
					DshEC ec_class = new DshEC();
					v_count = ec_class.id_count;
					if (v_count > 0) {
						id_list = new uint[v_count];
						name_list = new string[v_count];
						ec_class.get_id_list(id_list, name_list, v_count);
					}
					ec_class.Dispose();
					break;

				//----- SV 変数
				case formDgv.XDGV_SV:
					DshSV sv_class = new DshSV();
					v_count = sv_class.id_count;
					if (v_count > 0) {
						id_list = new uint[v_count];
						name_list = new string[v_count];
						sv_class.get_id_list(id_list, name_list, v_count);
					}
					sv_class.Dispose();
					break;

				//----- DV 変数
				case formDgv.XDGV_DV:
					DshDV dv_class = new DshDV();
					v_count = dv_class.id_count;
					if (v_count > 0) {
						id_list = new uint[v_count];
						name_list = new string[v_count];
						dv_class.get_id_list(id_list, name_list, v_count);
					}
					dv_class.Dispose();
					break;

				//----- V 変数
				case formDgv.XDGV_V:
					DshV v_class = new DshV();
					v_count = v_class.id_count;
					if (v_count > 0) {
						id_list = new uint[v_count];
						name_list = new string[v_count];
						v_class.get_id_list(id_list, name_list, v_count);
					}
					v_class.Dispose();
					break;
			}

			return v_count;
		}

		//----- refresh DGV
		public void refresh_dgv()
		{
			// Rereads the current values into the rows that already exist; the ID list is not
			// built again.
			class_dgv.ClearAllData();
			disp_data();
		}
	}
}
