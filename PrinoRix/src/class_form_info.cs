using System.Windows.Forms;
using DshEngClass;

namespace PrinoRix
{
	class class_form_info
	{
		public const int FX_EC			=  0;		//	EC 定数
		public const int FX_SV			=  1;		//	SV 状態変数
		public const int FX_DV			=  2;		//	DV データ変数
		public const int FX_V			=  3;		//	V 変数
		public const int FX_TRACE		=  4;		//	TRACE 定義
		public const int FX_LIMIT		=  5;		//	LIMIT 定義
		public const int FX_CE			=  6;		//	CE 収集事項
		public const int FX_RP			=  7;		//	RP レポート
		public const int FX_AL			=  8;		//	AL アラーム
		public const int FX_PP			=  9;		//	PPID 定義
		public const int FX_FPP			= 10;		//	Formatted PPID 定義
		public const int FX_RCP			= 11;		//	Recipe 定義
		public const int FX_CAR			= 12;		//	業界標準／キャリア
		public const int FX_SUBST		= 13;		//	業界標準／サブストレート
		public const int FX_TERM_MSG	= 14;		//	Terminal Message 定義
		public const int FX_CJ			= 15;		//	制御ジョブ
		public const int FX_PRJ			= 16;		//	プロセスジョブ
		public const int FX_SPOOL		= 17;		//	Spool Control
		public const int FX_SEND_REQ	= 18;		//	送信要求待ち状態一覧
		public const int FX_WP			= 19;		//	弊社仕様
		public const int FX_ACK			= 20;		//	Ack待ち状態一覧
		public const int FX_CLASS_DBG	= 21;		//	Class DLL Debug
		public const int FX_MAX			= 22;
		
		public static void set_form_info(int fx, Form f)
		{
			// Only 0 to FX_CLASS_DBG are accepted, so FX_MAX itself is refused.
			if (fx < 0 || fx > FX_CLASS_DBG) {
				return;
			}
			form_tab[fx] = f;
		}

		public static void reset_form_info(int fx)
		{
			if (fx < 0 || fx > FX_CLASS_DBG) {
				return;
			}
			form_tab[fx] = null;
		}

		/// <summary>
		/// Every open form is closed and its slot cleared, so set_form_info has to be called again
		/// before close_all_form can reach it.
		/// </summary>
		public static void close_all_form()
		{
			for (int i = 0; i < FX_MAX; i++) {
				if (form_tab[i] != null) {
					form_tab[i].Close();
					form_tab[i] = null;
				}
			}
		}

		private static Form[] form_tab = new Form[FX_MAX];
	}
}
