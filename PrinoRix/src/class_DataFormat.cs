/*
 * Sets the engine's data formats for the identifier kinds in one step, then logs the format now in
 * force for each. show_data_format reads every format back from the engine, so the log shows what
 * the engine holds rather than what was requested. setup_data_format takes the form only to pass
 * it on for logging.
 */
using DshEngClass;


namespace PrinoRix
{
	/// <summary>
	/// Holds only static methods and keeps no state between calls.
	/// </summary>
	class class_DataFormat
	{
		//----- Data Format 一括設定
		public static void setup_data_format(formMain fm, DshEngine eng_class, int fmt_index)
		{
			// Only index 2 sets the two-byte format code U2 on every identifier kind; any other
			// index leaves the engine's current formats unchanged.
			if (fmt_index == 2) {
				//	142/242 : U2
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.ALID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.RPID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.CEID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.VID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.ECID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.SVID,    DV.U2);
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.DVID,    DV.U2);
				// Each set_data_format call takes the FMT_INDEX kind cast to int and a format
				// code.
				eng_class.set_data_format((int)DshEngine.FMT_INDEX.DATAID,  DV.U2);
			}
			else {
				//  std : U4		
			}
			//----- データフォーマット情報の確認表示
			show_data_format(fm, eng_class);
		}

		//----- データフォーマットの確認
		//
		private static void show_data_format(formMain fm, DshEngine eng_class)
		{
			// A blank line and a header open this block in the log. Each kind is then read back
			// with get_data_format and printed with its label and raw code.
			fm.OutLog("");
			fm.OutLog("----- EQ Variable Data Format ----------------");

			string fmt_name;
			int fmt;

			// The log order (VID, ECID, SVID, DVID, ALID, RPID, CEID, DATAID) differs from the
			// order used in setup_data_format.
			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.VID);
			// Any code other than U4 is labelled "U2 ", so an unexpected code is shown as U2 with
			// its raw number after it.
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" VID  format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.ECID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" ECID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.SVID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" SVID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.DVID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" DVID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.ALID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" ALID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.RPID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" RPID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.CEID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" CEID format   = " + fmt_name + fmt.ToString());

			fmt = eng_class.get_data_format((int)DshEngine.FMT_INDEX.DATAID);
			fmt_name = (fmt == DV.U4) ? ("U4 ") : ("U2 ");
			fm.OutLog(" DATAID format = " + fmt_name + fmt.ToString());

			fm.OutLog("");
		}
	}
}
