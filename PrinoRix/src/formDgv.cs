/*
 * Shows one of seven data grids in a window, picked by x_dgv, which Load reads, so set_XDGV must
 * be called before the form is shown. On load it reads that grid's auto-refresh on/off state and
 * interval from a per-grid text file, creates the matching grid handler and shows its data.
 * Refreshes come from timer1 or the refresh menu, and both go to that one handler. On closing it
 * sends WM_DGV_CLOSED to f_caller unless close_flag is set, then writes the timer settings back.
 * The interval dialog returns its value as a window message handled in WndProc.
 */
using System.Windows.Forms;

namespace PrinoRix {
  public partial class formDgv : Form {

    public static System.Drawing.Color CLM_HEADER_BACK_COLOR = System.Drawing.Color.FromArgb( 0, 255, 0 );

    public static System.Drawing.Color CLM_HEADER_FORE_COLOR = System.Drawing.Color.FromArgb( 0, 0, 0 );

    public static System.Drawing.Color CLM0_BACK_COLOR  = System.Drawing.Color.FromArgb( 235, 235, 235 );

    /// <summary>
    /// Indexed by x_dgv, so the order follows the XDGV_ constants: XDGV_CE (4) uses "timer_ce".
    /// </summary>
    static string[]  TIMER_FILE_TAB={"timer_ec" , "timer_sv" , "timer_dv" , "timer_v" , "timer_ce" , "timer_rp" , "timer_al"};

    // ---------------------------------------------------------------
    public const int XDGV_EC        = 0;
    public const int XDGV_SV        = 1;
    public const int XDGV_DV        = 2;
    public const int XDGV_V         = 3;
    public const int XDGV_CE        = 4;
    public const int XDGV_RP        = 5;
    public const int XDGV_AL        = 6;

    // sent to f_caller when the grid closes
    public const int WM_DGV_CLOSED  = 3019;

    // ---------------------------------------------------------------
    private formMain    fm;
    public  Form        f_caller;
    /// <summary>
    /// Any nonzero value stops FormClosing from sending WM_DGV_CLOSED to f_caller.
    /// </summary>
    public  int         close_flag;
    public  int         x_dgv;

    private class_dgv_v       class_dgv_ec;
    private class_dgv_v       class_dgv_sv;
    private class_dgv_v       class_dgv_dv;
    private class_dgv_v       class_dgv_v;
    private class_dgv_CE      class_dgv_ce;
    private class_dgv_Report  class_dgv_rp;
    private class_dgv_Alarm   class_dgv_al;

    /// <summary>
    /// Refresh period in seconds; it stays 3 when no settings file exists.
    /// </summary>
    int     time_interval = 3;

    /// <summary>
    /// Indexed by x_dgv like TIMER_FILE_TAB; gives the HTML file name prefix and title.
    /// </summary>
    string[]  html_name = { "EC"    , "SV"      , "DVVAL"   , "V"   , "CE"   , "Report" , "Alarm"};

    // ---------------------------------------------------------------
    // コンストラクタ
    // ---------------------------------------------------------------
    public formDgv() {
      InitializeComponent();
    }

    public void set_XDGV(int x) {
      x_dgv   = x;
    }

    public DataGridView get_dgv() {
      return(dgv);
    }

    // --------------------------------------------------------------
    // ロード
    // --------------------------------------------------------------
    private void formDgv_Load(object sender, System.EventArgs e) {
      fm      = formMain.fm;
      this.Top  = 20;
      this.Left = 40;
      Icon    = fm.Icon;

      // Starts with refresh off; restore_refresh_timer turns it on only if the file says "ON".
      set_timer_menu_onoff(false);
      restore_refresh_timer();

      create_dgv_class();

      // This turns seconds into milliseconds and replaces the raw value restore_refresh_timer put
      // in Interval. A file holding 5 ends up as 5000 ms.
      timer1.Interval  = time_interval*1000;
      timer1.Enabled   = false;    
      // A disabled "On" menu item means refresh was restored as on, so the timer is started again.
      if(menuTimerOn.Enabled==false) {
        timer1.Enabled   = true;    
      }
    }

    // --------------------------------------------------------------
    // 終了通知
    // --------------------------------------------------------------
    private void formDgv_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e) {
	if(close_flag==0) {
	  // SendMessage waits until f_caller has handled the notice before closing goes on.
	  WinAPI.SendMessage(f_caller.Handle,WM_DGV_CLOSED,0,0);
	}
	save_refresh_timer();
    }

    // --------------------------------------------------------------
    // メニュー
    // --------------------------------------------------------------
    private void menuExit_Click(object sender, System.EventArgs e) {
      Close();
    }

    private void mrenuRefresh_Click(object sender, System.EventArgs e) {
      refresh_dgv();
    }


    // --------------------------------------------------------------
    // dgvの設定
    // --------------------------------------------------------------
    private void create_dgv_class() {
      // Only the field for the current x_dgv is assigned and the others stay null, so refresh_dgv
      // must switch on the same value.
      switch(x_dgv) {
      case XDGV_EC:
        class_dgv_ec    = new class_dgv_v(f_caller , this , dgv , x_dgv);
        class_dgv_ec.show_data();
        break;
      case XDGV_SV:
        class_dgv_sv    = new class_dgv_v(f_caller , this , dgv , x_dgv);
        class_dgv_sv.show_data();
        break;
      case XDGV_DV:
        class_dgv_dv    = new class_dgv_v(f_caller , this , dgv , x_dgv);
        class_dgv_dv.show_data();
        break;
      case XDGV_V:
        class_dgv_v     = new class_dgv_v(f_caller , this , dgv , x_dgv);
        class_dgv_v.show_data();
        break;
      case XDGV_CE:
        class_dgv_ce   = new class_dgv_CE(f_caller , this , dgv , x_dgv);
        class_dgv_ce.show_data();
        break;
      case XDGV_RP:
        class_dgv_rp   = new class_dgv_Report(f_caller , this , dgv , x_dgv);
        class_dgv_rp.show_data();
        break;
      case XDGV_AL:
        class_dgv_al   = new class_dgv_Alarm(f_caller , this , dgv , x_dgv);
        class_dgv_al.show_data();
        break;
      }
    }

    private void refresh_dgv() {
      switch(x_dgv) {
      case XDGV_EC:
        class_dgv_ec.refresh_dgv();
        break;
      case XDGV_SV:
        class_dgv_sv.refresh_dgv();
        break;
      case XDGV_DV:
        class_dgv_dv.refresh_dgv();
        break;
      case XDGV_V:
        class_dgv_v.refresh_dgv();
        break;
      case XDGV_CE:
        class_dgv_ce.refresh_dgv();
        break;
      case XDGV_RP:
        class_dgv_rp.refresh_dgv();
        break;
      case XDGV_AL:
        class_dgv_al.refresh_dgv();
        break;
      }
    }

    // --------------------------------------------------------------
    // dgv更新周期設定
    // --------------------------------------------------------------
    private void menuTimerInterval_Click(object sender, System.EventArgs e) {
      formTimerValue f= new formTimerValue();

      f.cur_time_value  =time_interval;
      // The dialog gets this form's handle so it can send back WM_TIMER_VALUE, which WndProc
      // handles.
      f.f_h             =Handle;
      f.ShowDialog();
    }

    // 通知されたメッセージを処理し、残りをデフォルトの WndProc メソッドに渡します。
    [System.Security.Permissions.PermissionSetAttribute(System.Security.Permissions.SecurityAction.Demand, Name="FullTrust")]
      protected override void WndProc(ref Message m) {

      switch(m.Msg) {
      case formTimerValue.WM_TIMER_VALUE:
	// WParam carries seconds; 7 gives an Interval of 7000 ms. The new value is only written to the
	// file when the form closes.
	time_interval	  			   =(int)m.WParam;
	timer1.Interval	  			   =time_interval*1000;  // 秒
	break;
      default:
	break;
      }
      // Every message, including WM_TIMER_VALUE, still goes to the base handler.
      base.WndProc(ref m);
    }


    // --------------------------------------------------------------
    // timer処理
    // --------------------------------------------------------------
    private void timer1_Tick(object sender, System.EventArgs e) {
      refresh_dgv();
    }

    private void menuTimerOn_Click(object sender, System.EventArgs e) {
      set_timer_menu_onoff(true);    
    }
    private void menuTimerOff_Click(object sender, System.EventArgs e) {
      set_timer_menu_onoff(false);    
    }

    // --------------------------------------------------------------
    // 周期更新の設定保存・復元
    // --------------------------------------------------------------
    private void restore_refresh_timer() {
      string   buf;

      // For XDGV_SV this is BASE_DIR\timer_sv.txt.
      string   fn =fm.BASE_DIR+"\\"+TIMER_FILE_TAB[x_dgv]+".txt";
      if(System.IO.File.Exists(fn)==false) {
	return;
      }

      System.IO.StreamReader r=new System.IO.StreamReader(fn);

      // First line holds the state. Only the exact text "ON" turns refresh on; any other text
      // turns it off.
      buf=r.ReadLine();
      if(buf!=null) {
	if(buf=="ON") {
	  set_timer_menu_onoff(true);
	}
	else {
	  set_timer_menu_onoff(false);
	}

	// Second line holds the interval in seconds. It is only read when a first line exists.
	buf=r.ReadLine();
	if(buf!=null) {
	  int  val =System.Convert.ToInt32(buf);

	  // Values outside 1..10 fall back to 3 seconds (0 would be a timer interval the timer refuses).
	  if(val<1 || val>10) {
	    val =3;
	  }
	  // Stores the raw seconds in Interval; Load multiplies it by 1000 afterwards.
	  time_interval =timer1.Interval =val;
	}
      }

      r.Close();
    }

    private void save_refresh_timer() {
      string   fn =fm.BASE_DIR+"\\"+TIMER_FILE_TAB[x_dgv]+".txt";

      System.IO.StreamWriter w =new System.IO.StreamWriter(fn);

      // The state is taken from the menu: an enabled "On" item means the timer is off, so "OFF" is
      // written.
      string  val="ON";
      if(menuTimerOn.Enabled==true) {
	val   ="OFF";
      }
      w.WriteLine(val);
      // Writes the two lines in the order restore_refresh_timer reads them: state first, then
      // seconds.
      w.WriteLine(time_interval.ToString());

      w.Close();
    }
        
    // --------------------------------------------------------------
    // Menuの設定
    // --------------------------------------------------------------
    private void set_timer_menu_onoff(bool on) {
      // The menu items and the timer are switched together, so the "On" item's Enabled value
      // always shows the timer state, and save_refresh_timer relies on that.
      menuTimerOn.Enabled     =!on;
      menuTimerOff.Enabled    =on;
      timer1.Enabled          =on;
    }


    // --------------------------------------------------------------
    // HTML出力
    // --------------------------------------------------------------
    private void menuHtml_Click(object sender, System.EventArgs e) {
      System.DateTime dt	 =System.DateTime.Now;
      // Used only for the page title; the suggested file name has no timestamp.
      string          datetime =dt.ToString("yyyy/MM/dd-HH:mm:ss");

      string          fn       =html_name[x_dgv]+"_info.html";
      string          title    =html_name[x_dgv]+" - 情報一覧表　　　　"+datetime;

      // Asks the user for a file name, offering "<prefix>_info.html". An empty result counts as
      // cancel and nothing is written.
      fn     =ValreTec.PrilavelDgvHtml.InputHtmFileName(fn);
      if(fn=="") {
	return;
      }

      // Writes the grid's current contents to the chosen file, then opens it for viewing.
      ValreTec.PrilavelDgvHtml.MakeHtmlFile(dgv , fn , title);
      ValreTec.PrilavelDgvHtml.ShowHtml(fn);
    }

  }
}
