/*
 * Provides a Windows Forms test window for process jobs kept by the DshEngClass library. It fills
 * combo boxes with job, carrier, recipe and collection-event IDs read through each class's
 * get_id_list, then lets the user allocate, fetch, delete and write jobs, and set or read a state
 * number. One DshPrj held in obj_info is created at load, replaced on each write and disposed on
 * close, and the job buttons act on it. Writing runs btnSetInfo_Click into set_prj_info, which
 * copies the controls into obj_info before obj_info.set(). Results go to the main form's log
 * through OutLog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using DshEngClass;
using DshFormLib;

namespace PrinoRix
{
    /// <summary>
    /// Runs as an owned window of formMain. Its closing handler re-enables formMain.fm.btnPrj and
    /// resets this form's entry in class_form_info.
    /// </summary>
    public class formPRJ : System.Windows.Forms.Form
    {
        /// <summary>
        /// This is the capacity of each list array and the limit passed to get_id_list.
        /// </summary>
        const int MAX_ID            = 256;

        private formMain fm;

        /// <summary>
        /// id_list and name_list are parallel: index i of each describes the same job. Only the
        /// first id_count entries are current after a reload; later slots keep whatever an earlier,
        /// longer list left there.
        /// </summary>
        string[] id_list			= new string[MAX_ID];
        string[] name_list			= new string[MAX_ID];
        int id_count;

        /// <summary>
        /// Carrier IDs and names, parallel by index, with carid_count valid entries.
        /// </summary>
        string[] carid_list			= new string[MAX_ID];
        string[] carname_list		= new string[MAX_ID];
        int carid_count;

        /// <summary>
        /// Recipe IDs and names, parallel by index, with rcpid_count valid entries.
        /// </summary>
        string[] rcpid_list			= new string[MAX_ID];
        string[] rcpname_list		= new string[MAX_ID];
        int rcpid_count;

        /// <summary>
        /// Numeric CEIDs matched by index to cename_list. cbCeid shows only the names, so a
        /// selected index maps back to a CEID here.
        /// </summary>
        uint[] ceid_list			= new uint[MAX_ID];
        string[] cename_list		= new string[MAX_ID];
        int ceid_count;

        /// <summary>
        /// The job object the ID buttons call. btnSetInfo_Click disposes it and replaces it with a
        /// new DshPrj, and formPRJ_FormClosing disposes the last one.
        /// </summary>
        DshEngClass.DshPrj obj_info;

		private System.ComponentModel.IContainer components;

        internal System.Windows.Forms.Label label7;
        internal System.Windows.Forms.GroupBox groupBox1;
        internal System.Windows.Forms.Label label8;
        internal System.Windows.Forms.ComboBox cbCeid;
        internal System.Windows.Forms.ComboBox cbMF;
        internal System.Windows.Forms.Label label6;
        internal System.Windows.Forms.Label label2;
        internal System.Windows.Forms.Button btnSetState;
        internal System.Windows.Forms.Button btnDelIno;
        internal System.Windows.Forms.Button btnGetInfo;
        internal System.Windows.Forms.Label label1;
        internal System.Windows.Forms.Button btnQuit;
        internal System.Windows.Forms.Button btnSetInfo;
        internal System.Windows.Forms.Button btnGetList;
        internal System.Windows.Forms.Button btnAlloc;
        internal System.Windows.Forms.ComboBox cbId;
        internal System.Windows.Forms.Button btnGetState;
        internal System.Windows.Forms.ComboBox cbRcpid;
        internal System.Windows.Forms.ComboBox cbState;
        internal System.Windows.Forms.Label label11;
        internal System.Windows.Forms.ComboBox cbStart;
        private System.Windows.Forms.GroupBox groupBox5;
        internal System.Windows.Forms.ComboBox cbMid;
        internal System.Windows.Forms.Label label21;
        internal System.Windows.Forms.Label label22;
        internal System.Windows.Forms.TextBox txtMidCount;
        private System.Windows.Forms.GroupBox groupBox4;
        internal System.Windows.Forms.ComboBox cbCarid;
        internal System.Windows.Forms.Label label5;
        internal System.Windows.Forms.TextBox txtCarCount;
        internal System.Windows.Forms.Label label4;
        internal System.Windows.Forms.ComboBox cbPr;
        internal System.Windows.Forms.Label label3;

        public formPRJ()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The order matters here. obj_info must exist before setup_list reads the job list through
        /// it, and setup_state_list must select defaults in cbStart and cbPr before set_prj_info
        /// parses their text.
        /// </summary>
        private void formPRJ_Load(object sender, EventArgs e)
        {
            // The form must be shown with a formMain owner; the cast throws otherwise.
            fm			= (formMain)this.Owner;

            this.Top	= 0;
            // This places the form just right of the main window.
            this.Left   = formMain.fm.Left + formMain.fm.Width;

            obj_info	= new DshEngClass.DshPrj();

            setup_list();
            setup_state_list();

            // Setting the index raises cbMF_SelectedIndexChanged, which sets the initial enabled
            // state of both groups.
            cbMF.SelectedIndex = 0;
        }

        /// <summary>
        /// This also runs when btnQuit_Click calls Close(), so all exits pass through here.
        /// </summary>
        private void formPRJ_FormClosing(object sender, FormClosingEventArgs e)
        {
            obj_info.Dispose();

            // This re-enables the main form's button for opening this form.
            formMain.fm.btnPrj.Enabled = true;

            class_form_info.reset_form_info(class_form_info.FX_PRJ);
        }

        private void btnQuit_Click(object sender, System.EventArgs e)
        {            
            Close();
        }

        /// <summary>
        /// Reloads four combo boxes with one pattern: fetch up to MAX_ID IDs, clear the combo, add
        /// the IDs in list order, and select the first. Keeping the combo items in array order lets
        /// handlers index id_list and ceid_list by SelectedIndex.
        /// </summary>
        private void setup_list()
        {
            id_count				= obj_info.get_id_list(id_list,name_list,MAX_ID);
            cbId.Items.Clear();
            // With no IDs, this placeholder shows and SelectedIndex stays -1.
            cbId.Text				= "----";
            if(id_count >0 ){
                for(int i=0;i<id_count;i++){                    
                    cbId.Items.Add( id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }

            DshCar car				= new DshCar();
            carid_count				= car.get_id_list(carid_list,carname_list,MAX_ID);
            cbCarid.Items.Clear();
            cbCarid.Text			= "----";
            if(carid_count >0 ){
                for(int i=0;i<carid_count;i++){                    
                    cbCarid.Items.Add( carid_list[i]);
                }
                cbCarid.SelectedIndex = 0;
            }

            DshRecipe rcp			= new DshRecipe();
            rcpid_count				= rcp.get_id_list(rcpid_list,rcpname_list,MAX_ID);
            cbRcpid.Items.Clear();
            cbRcpid.Text			= "----";
            if(rcpid_count >0 ){
                for(int i=0;i<rcpid_count;i++){                    
                    cbRcpid.Items.Add( rcpid_list[i]);
                }
                cbRcpid.SelectedIndex = 0;
            }

            // Unlike the other three, cbCeid gets no placeholder text when its list is empty.
            DshCE ce				= new DshCE(0);
            ceid_count				= ce.get_id_list(ceid_list,cename_list,MAX_ID);
            cbCeid.Items.Clear();		
            if(ceid_count >0 ){
                for(int i=0;i<ceid_count;i++){                    
                    // The combo shows names, but set_prj_info reads ceid_list by the same index.
                    // Items must stay in list order.
                    cbCeid.Items.Add( cename_list[i]);
                }
                cbCeid.SelectedIndex = 0;
            }

            // The helper objects are disposed only after all four lists are read.
            car.Dispose();
            rcp.Dispose();
            ce.Dispose();
        }

        /// <summary>
        /// The newline is appended here, so OutLog("") writes an empty line.
        /// </summary>
        private void OutLog(string str)
        {
            formMain.fm.OutLog(str + "\n");
        }

        /// <summary>
        /// Prints the current obj_info through disp_prj_info, followed by an empty line as a
        /// separator.
        /// </summary>
        private void disp_obj_info()
        {
            disp_prj_info.disp_DshPrj(ref obj_info);
            OutLog("");
        }

        /// <summary>
        /// A nonzero return from Dlg.DlgBox ends the handler before any allocation. The alloc_id
        /// result is only logged; the list is reloaded whatever it returned.
        /// </summary>
        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string newid			= "";
            int ei					= Dlg.DlgBox("Allocate PRJID ","AllocateするPRJIDを入力してください。","PRJID001",ref newid);
            if(ei != 0){
                return ;
            }
            ei						= obj_info.alloc_id( newid);
            OutLog("  obj_info.alloc_id() ei = "	+ ei.ToString());
            setup_list();
            // This selects the new ID if it is in the refreshed list; otherwise the first entry
            // stays selected.
            for(int i=0;i<id_count;i++){
                if(id_list[i] == newid){
                    cbId.SelectedIndex = i;
                    break;
                }
            }
        }

        /// <summary>
        /// Logs the job list with a numbered line for each entry. setup_list then reads the same
        /// list a second time to refill cbId.
        /// </summary>
        private void btnGetList_Click(object sender, EventArgs e)
        {
            id_count				= obj_info.get_id_list(id_list,name_list,MAX_ID);
            OutLog("  GetList() id_count = "		+ id_count.ToString());
            for(int i=0;i<id_count;i++){
                OutLog("   " + DshLib.LeftPad(i.ToString(),3)
                    + ". = " + id_list[i] + "\n" );
            }
            // The reload resets the selection to the first ID.
            setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            // The constructor always gets PMF_CARRIER; the cbMF choice reaches the job only
            // through init_set in set_prj_info. From here on obj_info holds the new object, even
            // if set_prj_info then fails.
            if (cbId.SelectedIndex < 0)
            {
                OutLog("!! prjid invalid");
                return;
            }
            obj_info.Dispose();
            obj_info				= new DshPrj(id_list[cbId.SelectedIndex],(int)DshLib.PRJ_MF_TYPES.PMF_CARRIER);
            int ei					= set_prj_info();
            if(ei != 0){
                return ;
            }

            // This is reached only when set_prj_info returned 0. The set() result is logged, and
            // the job is displayed whatever set() returned.
            ei						= obj_info.set();
            OutLog("  obj_info.set()  ei="+ ei.ToString());

            disp_obj_info();
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {            
            // This needs a selected ID.
            if (cbId.SelectedIndex < 0)
            {
                OutLog("!! prjid invalid");
                return;
            }
            // The selected job is loaded into the existing obj_info instead of a new object.
            int ei					= obj_info.get(id_list[cbId.SelectedIndex]);
            OutLog("  obj_info.get() ei="+ ei.ToString());

            // Only negative codes stop here; zero and positive codes still display the job.
            if(ei < 0){
                return ;
            }

            disp_obj_info();

        }

        private void btnDelIno_Click(object sender, EventArgs e)
        {            
            if (cbId.SelectedIndex < 0)
            {
                OutLog("!! prjid invalid");
                return;
            }
            // The delete result is only logged, and the reload below runs even if it failed.
            int ei					= obj_info.delete(id_list[cbId.SelectedIndex]);
            OutLog("  obj_info.delete() ei="+ ei.ToString());

            // The list is reloaded so the deleted ID leaves the combo.
            setup_list();
        }

        /// <summary>
        /// Writes the selected index as the state number; for example, PROCESSING writes 3. If
        /// nothing is selected, -1 passes through unchanged.
        /// </summary>
        private void btnSetState_Click(object sender, System.EventArgs e)
        {
            obj_info.state = cbState.SelectedIndex;
        }

        /// <summary>
        /// Reads the state held in obj_info only, with no call to get().
        /// </summary>
        private void btnGetState_Click(object sender, System.EventArgs e)
        {                        
            // The logged prjid is the combo text, which need not be the job obj_info last loaded.
            OutLog("    prjid = " + cbId.Text + "  state = "+ obj_info.state.ToString());
        }

        private int get_MF()
        {
            // Index 0 maps to CARRIER and 1 to MATERIAL. Any other index, including -1, maps to
            // OTHERS.
            int index				= cbMF.SelectedIndex;
            if(index == 0){
                return (int)DshLib.PRJ_MF_TYPES.PMF_CARRIER;
            }
            if(index == 1){
                return (int)DshLib.PRJ_MF_TYPES.PMF_MATERIAL;
            }
            return (int)DshLib.PRJ_MF_TYPES.PMF_OTHERS;
        }

        /// <summary>
        /// Copies every setting control into obj_info and returns 0, or logs and returns -1 when
        /// the carrier, material or recipe choice cannot be used. It is called only from
        /// btnSetInfo_Click, right after obj_info is replaced. Convert.ToInt32 throws
        /// FormatException on non-numeric text in cbPr, cbStart, txtCarCount or txtMidCount.
        /// </summary>
        private int set_prj_info()
        {
            // PRJ情報設定.
            int prjpri				= System.Convert.ToInt32(cbPr.Text);
            int start				= System.Convert.ToInt32(cbStart.Text);
            int ceidcount			= 1;
            // If cbCeid has no entries, SelectedIndex is -1 and this array access throws
            // IndexOutOfRangeException.
            uint ceid				= ceid_list[cbCeid.SelectedIndex];
            int mf					= get_MF();

            // Both counts start at 0, so the loop for the branch not taken adds nothing.
            int caridcount			= 0;
            int mididcount			= 0;
            string[] ids			= new string[ (int)DshLib.PRJ_MAX.PRJ_MAX_CARID];
            string[] midids			= new string[ (int)DshLib.PRJ_MAX.PRJ_MAX_MID];
            // OTHERS takes this carrier branch too.
            if(mf != (int)DshLib.PRJ_MF_TYPES.PMF_MATERIAL){
                caridcount			= System.Convert.ToInt32(txtCarCount.Text);
                // The first caridcount carriers in list order are used, not the selected one. For
                // example, a count of 2 takes Items[0] and Items[1]. A count above the list size
                // is refused, and a count of zero or less adds no carrier.
                if(cbCarid.SelectedIndex == -1 || caridcount > cbCarid.Items.Count) {
                    OutLog(" !! carrier not set");
                    return -1;
                }
                for(int i=0;i<caridcount;i++){
                    ids[i]			= cbCarid.Items[i].ToString();
                }
            } else {
                mididcount			= System.Convert.ToInt32(txtMidCount.Text);
                // cbMid holds PRJ_MAX_MIDDATA generated names, so the default of 25 takes MID-0 to
                // MID-24.
                if(mididcount > cbMid.Items.Count) {
                    OutLog(" !! material not set");
                    return -1;
                }
                for(int i=0;i<mididcount;i++){
                    midids[i]		= cbMid.Items[i].ToString();
                }
            }

            string rcpid;
            if(cbRcpid.SelectedIndex == -1){
                OutLog(" !! recipe not found");
                return -1;
            }
            // The combo text is used, not the list entry, so typed text takes effect.
            rcpid					= cbRcpid.Text;

            // The job ID comes from cbId.Text rather than id_list.
            obj_info.init_set( cbId.Text,mf,prjpri,rcpid,start);

            // A DshRecipe opened with the chosen ID is read, passed to the job, and then disposed.
            DshRecipe rcp			= new DshRecipe(rcpid);
            // get() must run before the assignment so the job receives the recipe as read.
            rcp.get();
            obj_info.recipe_class	= rcp;
            rcp.Dispose();
            
            // Each carrier ID is added to the job, then its DshCar is read and added in the same
            // pass, so carid and car_class receive entries in the same order.
            for(int i=0;i<caridcount;i++){
                obj_info.carid		+= ids[i];
                DshCar car			= new DshCar(ids[i]);
                car.get();
                obj_info.car_class	+= car;
                car.Dispose();
            }

            // Material IDs are the generated MID-n names, added by name only with no object
            // lookup.
            for(int i=0;i<mididcount;i++){
                obj_info.mid		+= midids[i];
            }            
            // ceidcount is fixed at 1, so exactly one CEID, the selected one, is added.
            for(int i=0;i<ceidcount;i++){
                obj_info.ceid		+= ceid_list[cbCeid.SelectedIndex];
            }
                                    
            return 0;
        }

        /// <summary>
        /// Fills the state list and the MID names, then picks the defaults. cbStart and cbPr get
        /// their items from the designer, so the indexes chosen here assume its two items "0" and
        /// "1".
        /// </summary>
        private void setup_state_list()
        {
            cbState.Items.Clear();
            cbState.Items.Add("QUEUED");
            cbState.Items.Add("SETTING_UP");
            cbState.Items.Add("WAITING_FOR_START");
            cbState.Items.Add("PROCESSING");
            cbState.Items.Add("PROCESS_COMPLETE");
            // Each item's index is the state number written by btnSetState_Click, so "(RESERVED)"
            // keeps PAUSING at 6. Removing or reordering items changes the numbers sent.
            cbState.Items.Add("(RESERVED)");
            cbState.Items.Add("PAUSING");
            cbState.SelectedIndex = 0;

            cbMid.Items.Clear();
            // The number of generated MID names sets the upper bound that set_prj_info accepts for
            // the MID count.
            for(int i=0;i<(int)DshLib.PRJ_MAX.PRJ_MAX_MIDDATA;i++){
                cbMid.Items.Add("MID-" + i.ToString());
            }
            cbMid.SelectedIndex = 0;

            // Index 0 selects start value "0".
            cbStart.SelectedIndex = 0;
            // Index 1 selects priority "1".
            cbPr.SelectedIndex = 1;
        }
        /// <summary>
        /// Also runs once at load when formPRJ_Load sets index 0, so the carrier group starts
        /// enabled and the material group disabled.
        /// </summary>
        private void cbMF_SelectedIndexChanged(object sender, EventArgs e)
        {
            int mfindex						= cbMF.SelectedIndex;
            // MATERIAL enables the material controls; CARRIER and OTHERS enable the carrier ones,
            // as set_prj_info reads them.
            if(mfindex != 1){
                label4.Enabled = true;
                txtCarCount.Enabled = true;
                label5.Enabled = true;
                cbCarid.Enabled = true;
                label22.Enabled = false;
                txtMidCount.Enabled = false;
                label21.Enabled = false;
                cbMid.Enabled = false;
            } else {
                label4.Enabled = false;
                txtCarCount.Enabled = false;
                label5.Enabled = false;
                cbCarid.Enabled = false;
                label22.Enabled = true;
                txtMidCount.Enabled = true;
                label21.Enabled = true;
                cbMid.Enabled = true;
            }
        }

        #region 生成されたコード 
		/// <summary>
		/// Disposes only the designer-tracked components; obj_info is released in
		/// formPRJ_FormClosing, not here.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			// The base call runs whether disposing is true or false, so Form's own cleanup always
			// takes place.
			base.Dispose( disposing );
		}
        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
		private void InitializeComponent()
		{
            this.label7 = new System.Windows.Forms.Label();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cbPr = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbStart = new System.Windows.Forms.ComboBox();
            this.cbCeid = new System.Windows.Forms.ComboBox();
            this.cbMF = new System.Windows.Forms.ComboBox();
            this.cbRcpid = new System.Windows.Forms.ComboBox();
            this.cbState = new System.Windows.Forms.ComboBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnSetState = new System.Windows.Forms.Button();
            this.btnDelIno = new System.Windows.Forms.Button();
            this.btnGetInfo = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.btnQuit = new System.Windows.Forms.Button();
            this.btnSetInfo = new System.Windows.Forms.Button();
            this.btnGetList = new System.Windows.Forms.Button();
            this.btnAlloc = new System.Windows.Forms.Button();
            this.cbId = new System.Windows.Forms.ComboBox();
            this.btnGetState = new System.Windows.Forms.Button();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.cbMid = new System.Windows.Forms.ComboBox();
            this.label21 = new System.Windows.Forms.Label();
            this.label22 = new System.Windows.Forms.Label();
            this.txtMidCount = new System.Windows.Forms.TextBox();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.cbCarid = new System.Windows.Forms.ComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.txtCarCount = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.groupBox1.SuspendLayout();
            this.groupBox5.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.SuspendLayout();
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(8, 107);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(108, 20);
            this.label7.TabIndex = 97;
            this.label7.Text = "prprocessstart";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.cbPr);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.cbStart);
            this.groupBox1.Controls.Add(this.cbCeid);
            this.groupBox1.Controls.Add(this.cbMF);
            this.groupBox1.Controls.Add(this.cbRcpid);
            this.groupBox1.Controls.Add(this.cbState);
            this.groupBox1.Controls.Add(this.label11);
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Location = new System.Drawing.Point(174, 42);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(179, 202);
            this.groupBox1.TabIndex = 162;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "設定情報";
            // 
            // cbPr
            // 
            this.cbPr.Items.AddRange(new object[] {
            "0",
            "1"});
            this.cbPr.Location = new System.Drawing.Point(115, 55);
            this.cbPr.Name = "cbPr";
            this.cbPr.Size = new System.Drawing.Size(47, 20);
            this.cbPr.TabIndex = 174;
            this.cbPr.Text = "comboBox1";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(8, 55);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(88, 20);
            this.label3.TabIndex = 173;
            this.label3.Text = "prrecipemethod";
            // 
            // cbStart
            // 
            this.cbStart.Items.AddRange(new object[] {
            "0",
            "1"});
            this.cbStart.Location = new System.Drawing.Point(115, 107);
            this.cbStart.Name = "cbStart";
            this.cbStart.Size = new System.Drawing.Size(47, 20);
            this.cbStart.TabIndex = 172;
            this.cbStart.Text = "comboBox1";
            // 
            // cbCeid
            // 
            this.cbCeid.Location = new System.Drawing.Point(43, 145);
            this.cbCeid.Name = "cbCeid";
            this.cbCeid.Size = new System.Drawing.Size(119, 20);
            this.cbCeid.TabIndex = 171;
            this.cbCeid.Text = "comboBox1";
            // 
            // cbMF
            // 
            this.cbMF.Items.AddRange(new object[] {
            "CARRIER (13)",
            "MATERIAL (14)",
            "OTHERS (0)"});
            this.cbMF.Location = new System.Drawing.Point(49, 23);
            this.cbMF.Name = "cbMF";
            this.cbMF.Size = new System.Drawing.Size(113, 20);
            this.cbMF.TabIndex = 170;
            this.cbMF.SelectedIndexChanged += new System.EventHandler(this.cbMF_SelectedIndexChanged);
            // 
            // cbRcpid
            // 
            this.cbRcpid.Location = new System.Drawing.Point(49, 81);
            this.cbRcpid.Name = "cbRcpid";
            this.cbRcpid.Size = new System.Drawing.Size(113, 20);
            this.cbRcpid.TabIndex = 169;
            // 
            // cbState
            // 
            this.cbState.Location = new System.Drawing.Point(64, 171);
            this.cbState.Name = "cbState";
            this.cbState.Size = new System.Drawing.Size(98, 20);
            this.cbState.TabIndex = 168;
            this.cbState.Text = "comboBox1";
            // 
            // label11
            // 
            this.label11.Location = new System.Drawing.Point(8, 172);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(34, 16);
            this.label11.TabIndex = 167;
            this.label11.Text = "State";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(8, 146);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(64, 16);
            this.label8.TabIndex = 95;
            this.label8.Text = "ceid";
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(8, 82);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(64, 16);
            this.label6.TabIndex = 89;
            this.label6.Text = "ﾚｼﾋﾟID";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(8, 24);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(64, 16);
            this.label2.TabIndex = 81;
            this.label2.Text = "mf";
            // 
            // btnSetState
            // 
            this.btnSetState.Location = new System.Drawing.Point(52, 160);
            this.btnSetState.Name = "btnSetState";
            this.btnSetState.Size = new System.Drawing.Size(104, 23);
            this.btnSetState.TabIndex = 158;
            this.btnSetState.Text = "State設定";
            this.btnSetState.Click += new System.EventHandler(this.btnSetState_Click);
            // 
            // btnDelIno
            // 
            this.btnDelIno.Location = new System.Drawing.Point(52, 131);
            this.btnDelIno.Name = "btnDelIno";
            this.btnDelIno.Size = new System.Drawing.Size(104, 23);
            this.btnDelIno.TabIndex = 156;
            this.btnDelIno.Text = "PRJID削除";
            this.btnDelIno.Click += new System.EventHandler(this.btnDelIno_Click);
            // 
            // btnGetInfo
            // 
            this.btnGetInfo.Location = new System.Drawing.Point(50, 102);
            this.btnGetInfo.Name = "btnGetInfo";
            this.btnGetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnGetInfo.TabIndex = 154;
            this.btnGetInfo.Text = "PRJ情報取得";
            this.btnGetInfo.Click += new System.EventHandler(this.btnGetInfo_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(50, 9);
            this.label1.Name = "label1";
            this.label1.Padding = new System.Windows.Forms.Padding(0, 2, 0, 0);
            this.label1.Size = new System.Drawing.Size(55, 16);
            this.label1.TabIndex = 146;
            this.label1.Text = "PrjID選択";
            // 
            // btnQuit
            // 
            this.btnQuit.Location = new System.Drawing.Point(347, 338);
            this.btnQuit.Name = "btnQuit";
            this.btnQuit.Size = new System.Drawing.Size(48, 20);
            this.btnQuit.TabIndex = 167;
            this.btnQuit.Text = "閉じる";
            this.btnQuit.Click += new System.EventHandler(this.btnQuit_Click);
            // 
            // btnSetInfo
            // 
            this.btnSetInfo.Location = new System.Drawing.Point(50, 74);
            this.btnSetInfo.Name = "btnSetInfo";
            this.btnSetInfo.Size = new System.Drawing.Size(104, 23);
            this.btnSetInfo.TabIndex = 152;
            this.btnSetInfo.Text = "PRJ情報設定";
            this.btnSetInfo.Click += new System.EventHandler(this.btnSetInfo_Click);
            // 
            // btnGetList
            // 
            this.btnGetList.Location = new System.Drawing.Point(52, 219);
            this.btnGetList.Name = "btnGetList";
            this.btnGetList.Size = new System.Drawing.Size(104, 23);
            this.btnGetList.TabIndex = 150;
            this.btnGetList.Text = "IDﾘｽﾄ表示";
            this.btnGetList.Click += new System.EventHandler(this.btnGetList_Click);
            // 
            // btnAlloc
            // 
            this.btnAlloc.Location = new System.Drawing.Point(50, 42);
            this.btnAlloc.Name = "btnAlloc";
            this.btnAlloc.Size = new System.Drawing.Size(104, 24);
            this.btnAlloc.TabIndex = 151;
            this.btnAlloc.Text = "新規ID割り当て";
            this.btnAlloc.Click += new System.EventHandler(this.btnAlloc_Click);
            // 
            // cbId
            // 
            this.cbId.Location = new System.Drawing.Point(106, 9);
            this.cbId.Name = "cbId";
            this.cbId.Size = new System.Drawing.Size(152, 20);
            this.cbId.TabIndex = 147;
            this.cbId.Text = "comboBox1";
            // 
            // btnGetState
            // 
            this.btnGetState.Location = new System.Drawing.Point(52, 189);
            this.btnGetState.Name = "btnGetState";
            this.btnGetState.Size = new System.Drawing.Size(104, 23);
            this.btnGetState.TabIndex = 160;
            this.btnGetState.Text = "State取得";
            this.btnGetState.Click += new System.EventHandler(this.btnGetState_Click);
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.cbMid);
            this.groupBox5.Controls.Add(this.label21);
            this.groupBox5.Controls.Add(this.label22);
            this.groupBox5.Controls.Add(this.txtMidCount);
            this.groupBox5.Location = new System.Drawing.Point(221, 250);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(178, 72);
            this.groupBox5.TabIndex = 173;
            this.groupBox5.TabStop = false;
            this.groupBox5.Text = "MF=14 Material";
            // 
            // cbMid
            // 
            this.cbMid.Location = new System.Drawing.Point(54, 43);
            this.cbMid.Name = "cbMid";
            this.cbMid.Size = new System.Drawing.Size(113, 20);
            this.cbMid.TabIndex = 150;
            // 
            // label21
            // 
            this.label21.Location = new System.Drawing.Point(13, 44);
            this.label21.Name = "label21";
            this.label21.Size = new System.Drawing.Size(35, 19);
            this.label21.TabIndex = 96;
            this.label21.Text = "MID";
            // 
            // label22
            // 
            this.label22.Location = new System.Drawing.Point(11, 20);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(55, 15);
            this.label22.TabIndex = 95;
            this.label22.Text = "MID数";
            // 
            // txtMidCount
            // 
            this.txtMidCount.Location = new System.Drawing.Point(75, 19);
            this.txtMidCount.Name = "txtMidCount";
            this.txtMidCount.Size = new System.Drawing.Size(48, 19);
            this.txtMidCount.TabIndex = 93;
            this.txtMidCount.Text = "25";
            this.txtMidCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.cbCarid);
            this.groupBox4.Controls.Add(this.label5);
            this.groupBox4.Controls.Add(this.txtCarCount);
            this.groupBox4.Controls.Add(this.label4);
            this.groupBox4.Location = new System.Drawing.Point(10, 250);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(178, 72);
            this.groupBox4.TabIndex = 172;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "MF=13 Carrier";
            // 
            // cbCarid
            // 
            this.cbCarid.Location = new System.Drawing.Point(63, 43);
            this.cbCarid.Name = "cbCarid";
            this.cbCarid.Size = new System.Drawing.Size(113, 20);
            this.cbCarid.TabIndex = 149;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(13, 43);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(46, 17);
            this.label5.TabIndex = 91;
            this.label5.Text = "ｷｬﾘｱID";
            // 
            // txtCarCount
            // 
            this.txtCarCount.Location = new System.Drawing.Point(69, 19);
            this.txtCarCount.Name = "txtCarCount";
            this.txtCarCount.Size = new System.Drawing.Size(48, 19);
            this.txtCarCount.TabIndex = 90;
            this.txtCarCount.Text = "1";
            this.txtCarCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(13, 19);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(64, 16);
            this.label4.TabIndex = 89;
            this.label4.Text = "ｷｬﾘｱ数";
            // 
            // formPRJ
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(407, 364);
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnSetState);
            this.Controls.Add(this.btnDelIno);
            this.Controls.Add(this.btnGetInfo);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnQuit);
            this.Controls.Add(this.btnSetInfo);
            this.Controls.Add(this.btnGetList);
            this.Controls.Add(this.btnAlloc);
            this.Controls.Add(this.cbId);
            this.Controls.Add(this.btnGetState);
            this.Name = "formPRJ";
            this.Text = "formPRJ";
            this.Load += new System.EventHandler(this.formPRJ_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.formPRJ_FormClosing);
            this.groupBox1.ResumeLayout(false);
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.ResumeLayout(false);

		}
		#endregion
    }
}
