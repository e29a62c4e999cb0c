/*
 * Edits and exercises a single DshSubst held in obj_info, writing each result to the main form's
 * log through OutLog. Load casts the owner to formMain, creates a placeholder obj_info and fills
 * the combo boxes, so most handlers rely on Load having run first. Stored entries are listed into
 * cbId and are allocated, stored, read and deleted by the ID in cbId.Text. Single Set buttons
 * change one field of obj_info in memory, while Subst情報設定 rebuilds obj_info from every screen
 * field and stores it. Location history is staged locally in h_list and h_count, copied into
 * obj_info on store and copied back after a read.
 */
using System;
using System.Windows.Forms;
using DshFormLib;

namespace PrinoRix
{
    using Dlg = DshFormLib.Dlg;
    using DshEngClass;
    using ValreTec;

    public partial class formSUBST : Form
    {
        /// <summary>
        /// Only builds the controls; fm and obj_info stay null until formSUBST_Load runs.
        /// </summary>
        public formSUBST()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Capacity of id_list and name_list, also passed to get_id_list as the most IDs it may
        /// write.
        /// </summary>
        const int MAX_ID = 256;
        /// <summary>
        /// Capacity of h_list; btnAddLocHist_Click refuses to add once h_count reaches it.
        /// </summary>
        const int MAX_HIST = 128;

        /// <summary>
        /// Owner form, set in Load; used to place this form and to re-enable its btnSubst when this
        /// form closes.
        /// </summary>
        private formMain fm;

        /// <summary>
        /// Filled by get_id_list; only the first id_count entries are meaningful, and older entries
        /// beyond that stay in the array.
        /// </summary>
        private readonly string[] id_list = new string[MAX_ID];
        private readonly string[] name_list = new string[MAX_ID];
        /// <summary>
        /// Staged location history: the first h_count entries are the current list, and entries
        /// past h_count are ignored rather than cleared.
        /// </summary>
        private readonly DshLocHist[] h_list = new DshLocHist[MAX_HIST];


        private int id_count;
        /// <summary>
        /// The one object that every Set and Get button reads or writes; it is replaced in
        /// btnSetInfo_Click and disposed when the form closes.
        /// </summary>
        private DshSubst obj_info;
        private int h_count;

        /// <summary>
        /// Static, so the counter is shared by every instance and survives closing the form; the
        /// first Load names LOC-1, and the next form's Load names LOC-2.
        /// </summary>
        private static int loc_no;

        private void formSUBST_Load(object sender, EventArgs e)
        {
            // A null Owner casts to null and then fails at fm.Left; an owner of another type
            // throws InvalidCastException here.
            fm = (formMain)Owner;
            this.Top = 0;
            // Places this form at the top of the screen, directly to the right of the main form.
            this.Left = fm.Left + fm.Width;

            // setup_list calls get_id_list on obj_info, so a placeholder object must exist before
            // it runs.
            obj_info = new DshSubst(" ");

            setup_list();
            setup_state_list();

            // Runs after setup_state_list, so the generated LOC-n text replaces the LOC-2
            // selection in cbHLocId, and both time boxes start with the current time.
            txtHLocId_DoubleClick(sender, e);
            txtTimeIn_DoubleClick(sender, e);
            txtTimeOut_DoubleClick(sender, e);

        }

        private void formSUBST_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Releases the object, lets the main form open this form again, and calls
            // reset_form_info with FX_SUBST.
            obj_info.Dispose();

            fm.btnSubst.Enabled = true;
            class_form_info.reset_form_info(class_form_info.FX_SUBST);
        }

        private void btnQuit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void setup_list()
        {
            // The return value is the number of IDs written, and the loop below adds exactly that
            // many to cbId.
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);

            cbId.Items.Clear();
            // "----" remains when there are no IDs; otherwise selecting index 0 replaces it with
            // the first ID.
            cbId.Text = "----";
            if (id_count > 0)
            {
                for (int i = 0; i < id_count; i++)
                {
                    cbId.Items.Add(id_list[i]);
                }
                cbId.SelectedIndex = 0;
            }
        }

        private void OutLog(string str)
        {
            // Goes through the static formMain.fm rather than the fm field, and adds the line
            // break for the caller.
            formMain.fm.OutLog(str + "\n");
        }

        void disp_obj_info()
        {
            // A blank OutLog follows the dump so that an empty line separates it from the next
            // output.
            disp_substrate_info.disp_DshSubst(ref this.obj_info);
            OutLog("");
        }

        private void btnAlloc_Click(object sender, EventArgs e)
        {
            string id = "";
            // The typed ID comes back through id; any result other than 0 leaves without
            // allocating.
            int di = DshFormLib.Dlg.DlgBox("Allocate SUBSTID ",
                "AllocateするSUBSTIDを入力してください。", "SUBSTID001", ref id);
            if (di != 0) return;
            // ei is only logged, so the list is refreshed either way; if the ID is not in the new
            // list, the selection made by setup_list stays.
            int ei = obj_info.alloc_id(id);
            OutLog("  obj_info.alloc_id() ei = " + ei.ToString());
            setup_list();
            for (int i = 0; i < id_count; i++)
            {
                if (id_list[i] == id) { cbId.SelectedIndex = i; break; }
            }
        }

        private void btnGetList_Click(object sender, EventArgs e)
        {
            // Logs the list, then setup_list reads it a second time to refill cbId.
            id_count = obj_info.get_id_list(id_list, name_list, MAX_ID);
            OutLog("  GetList() id_count = " + id_count.ToString());
            for (int i = 0; i < id_count; i++)
            {
                // The index is left-padded to three characters, so entry 7 is shown as "  7. =
                // ID".
                OutLog("   " + DshLib.LeftPad(i.ToString(), 3)
                    + ". = " + id_list[i] + "\n");
            }
            setup_list();
        }

        private void btnSetInfo_Click(object sender, EventArgs e)
        {
            // The new object is named by cbId.Text, so values set earlier on the old object with
            // the single Set buttons are dropped; the screen fields are copied in before set().
            obj_info.Dispose();
            obj_info = new DshSubst(cbId.Text);
            setup_subst_info();
            int ei = obj_info.set();
            OutLog("  obj_info.set()  ei=" + ei.ToString());

            disp_obj_info();
        }

        /// <summary>
        /// Copies every screen field into obj_info; the lists give their position as the code, as
        /// the single Set buttons do. The history is the h_count entries of h_list.
        /// </summary>
        private void setup_subst_info()
        {
            obj_info.acquired_id = txtAcqID.Text;
            obj_info.lot_id = txtLotId.Text;
            obj_info.location = cbSubstLoc.Text;
            obj_info.source = cbSource.Text;
            obj_info.destination = cbDest.Text;
            obj_info.batch_location = txtBatchLocID.Text;
            obj_info.pos_in_batch = txtPosInBatch.Text;
            obj_info.state = cbStatus.SelectedIndex;
            obj_info.id_status = cbIdStatus.SelectedIndex;
            obj_info.material_status = cbMaterialStatus.SelectedIndex;
            obj_info.proc_state = cbProcState.SelectedIndex;
            obj_info.loc_state = cbLocState.SelectedIndex;
            obj_info.type = cbType.SelectedIndex;
            obj_info.usage = cbUsage.SelectedIndex;

            // Gives obj_info its own array of exactly h_count elements, so later adds to h_list do
            // not change its hist_list; h_count 0 gives an empty array.
            DshLocHist[] hist = new DshLocHist[h_count];
            Array.Copy(h_list, hist, h_count);
            obj_info.hist_list = hist;
            obj_info.hist_count = h_count;
        }

        private void btnGetInfo_Click(object sender, EventArgs e)
        {
            // Reads the record named in cbId.Text into obj_info; only when ei is 0 is the staged
            // history replaced and the object shown.
            int ei = obj_info.get(cbId.Text);
            OutLog("  obj_info.get()  ei=" + ei.ToString());

            if(ei == 0)
            {
                set_loc_hist(obj_info);
                disp_obj_info();
            }
        }

        private void set_loc_hist(DshSubst subst)
        {
            // Discards the staged entries and rebuilds them from subst; for example, hist_count 3
            // fills h_list[0..2] and shows "3".
            h_count = 0;
            int n = subst.hist_count;
            for(int i=0; i< n; i++)
            {
                h_list[h_count] = new DshLocHist(
                    subst.hist_list[i].location,
                    subst.hist_list[i].time_in,
                    subst.hist_list[i].time_out);
                h_count++;
            }
            txtHCount.Text = h_count.ToString();
        }


        private void btnDelIno_Click(object sender, EventArgs e)
        {
            // Deletes by the ID in cbId, then refreshes cbId; obj_info itself is not changed.
            int ei = obj_info.delete(cbId.Text);
            OutLog("  obj_info.delete()  ei=" + ei.ToString());
            setup_list();
        }

        private void btnSetAcqID_Click(object sender, EventArgs e)
        {
            // Changes only the in-memory obj_info; btnSetInfo_Click builds a new object from the
            // screen fields, so it does not carry this value over.
            obj_info.acquired_id = txtAcqID.Text;
            OutLog("  obj_info.acquired_id(set) = " + obj_info.acquired_id);
        }

        private void btnGetAcqID_Click(object sender, EventArgs e)
        {
            // Shows the value in memory, which comes from the last read, the last single Set, or
            // the screen fields at the last store.
            OutLog("  obj_info.acquired_id(get) = " + obj_info.acquired_id);
        }

        private void btnSetLotId_Click(object sender, EventArgs e)
        {
            obj_info.lot_id = txtLotId.Text;
            OutLog("  obj_info.lot_id(set) = " + obj_info.lot_id);
        }

        private void btnGetLotId_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.lot_id(get) = " + obj_info.lot_id);
        }

        private void btnSetLocId_Click(object sender, EventArgs e)
        {
            obj_info.location = cbSubstLoc.Text;
            OutLog("  obj_info.location(set) = " + obj_info.location);
        }

        private void btnGetLocId_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.location(get) = " + obj_info.location);
        }

        private void btnSetSource_Click(object sender, EventArgs e)
        {
            obj_info.source = cbSource.Text;
            OutLog("  obj_info.source(set) = " + obj_info.source);
        }

        private void btnGetSource_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.source(get) = " + obj_info.source);
        }

        private void btnSetDest_Click(object sender, EventArgs e)
        {
            obj_info.destination = cbDest.Text;
            OutLog("  obj_info.destination(set) = " + obj_info.destination);
        }

        private void btnGetDest_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.destination(get) = " + obj_info.destination);
        }

        private void btnSetBatchLoc_Click(object sender, EventArgs e)
        {
            obj_info.batch_location = txtBatchLocID.Text;
            OutLog("  obj_info.batch_location(set) = " + obj_info.batch_location);
        }

        private void btnGetBatchLoc_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.batch_location(get) = " + obj_info.batch_location);
        }

        private void btnSetPosInBat_Click(object sender, EventArgs e)
        {
            obj_info.pos_in_batch = txtPosInBatch.Text;
            OutLog("  obj_info.pos_in_batch(set) = " + obj_info.pos_in_batch);
        }

        private void btnGetPosInBat_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.pos_in_batch(get) = " + obj_info.pos_in_batch);
        }

        private void btnSetState_Click(object sender, EventArgs e)
        {
            // The combo box position is the stored code: AtWork gives 1, and no selection gives
            // -1.
            obj_info.state = cbStatus.SelectedIndex;
            OutLog("  obj_info.state(set) = " + obj_info.state.ToString());
        }

        private void btnGetState_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.state(get) = " + obj_info.state.ToString());
        }

        private void btnSetIdStatus_Click(object sender, EventArgs e)
        {
            obj_info.id_status = cbIdStatus.SelectedIndex;
            OutLog("  obj_info.id_status(set) = " + obj_info.id_status.ToString());
        }

        private void btnGetIdStatus_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.id_status(get) = " + obj_info.id_status.ToString());
        }

        private void btnSetMateStat_Click(object sender, EventArgs e)
        {
            obj_info.material_status = cbMaterialStatus.SelectedIndex;
            OutLog("  obj_info.material_status(set) = " + obj_info.material_status.ToString());
        }

        private void btnGetMateStat_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.material_status(get) = " + obj_info.material_status.ToString());
        }

        private void btnSetProcState_Click(object sender, EventArgs e)
        {
            obj_info.proc_state = cbProcState.SelectedIndex;
            OutLog("  obj_info.proc_state(set) = " + obj_info.proc_state.ToString());
        }

        private void btnGetProcState_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.proc_state(get) = " + obj_info.proc_state.ToString());
        }

        private void btnSetLocStat_Click(object sender, EventArgs e)
        {
            obj_info.loc_state = cbLocState.SelectedIndex;
            OutLog("  obj_info.loc_state(set) = " + obj_info.loc_state.ToString());
        }

        private void btnGetLocStat_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.loc_state(get) = " + obj_info.loc_state.ToString());
        }

        private void btnSetType_Click(object sender, EventArgs e)
        {
            obj_info.type = cbType.SelectedIndex;
            OutLog("  obj_info.type(set) = " + obj_info.type.ToString());
        }

        private void btnGetType_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.type(get) = " + obj_info.type.ToString());
        }

        private void btnSetUsage_Click(object sender, EventArgs e)
        {
            obj_info.usage = cbUsage.SelectedIndex;
            OutLog("  obj_info.usage(set) = " + obj_info.usage.ToString());
        }

        private void btnGetUsage_Click(object sender, EventArgs e)
        {
            OutLog("  obj_info.usage(get) = " + obj_info.usage.ToString());
        }

        private void btnResetLocHist_Click(object sender, EventArgs e)
        {
            // Only the counter is cleared; later adds overwrite the old entries from index 0.
            h_count = 0;
            txtHCount.Text = h_count.ToString();
        }

        private void btnAddLocHist_Click(object sender, EventArgs e)
        {
            string loc_id = cbHLocId.Text;
            string time_in = txtTimeIn.Text;
            string time_out = txtTimeOut.Text;

            // After 128 adds, the next add shows this message and stages nothing.
            if (h_count >= MAX_HIST)
            {
                MessageBox.Show("LocHistがいっぱいです。");
                return;
            }
            // The entry is built from the three boxes as typed; none of them is checked.
            h_list[h_count] = new DshLocHist(loc_id, time_in, time_out);
            h_count++;
            txtHCount.Text = h_count.ToString();
        }

        private void btnGetLocHist_Click(object sender, EventArgs e)
        {
            // Replaces any staged entries not yet stored with obj_info's history before showing
            // it.
            set_loc_hist(obj_info);
            disp_substrate_info.disp_DshLocHist(ref this.obj_info);
            OutLog("");
        }


        private void btnGetHistCount_Click(object sender, EventArgs e)
        {
            // Logs obj_info's count, which can differ from the staged h_count shown in txtHCount.
            OutLog("  obj_info.hist_count = " 
                + obj_info.hist_count.ToString());
        }

        /// <summary>
        /// Called from Load; the designer hooks txtTimeIn_DoubleClick_1 to the text box's
        /// DoubleClick.
        /// </summary>
        private void txtTimeIn_DoubleClick(object sender, EventArgs e)
        {
            DshLocHist w_hist = new DshLocHist();
            txtTimeIn.Text = w_hist.GetTime();
        }

        private void txtTimeOut_DoubleClick(object sender, EventArgs e)
        {
            DshLocHist w_hist = new DshLocHist();
            txtTimeOut.Text = w_hist.GetTime();
        }

        private void txtHLocId_DoubleClick(object sender, EventArgs e)
        {
            // Increments before formatting, so the first value produced is LOC-1.
            loc_no++;
            cbHLocId.Text = "LOC-" + loc_no.ToString();
        }

        private void setup_state_list()
        {
            // Item order defines the codes sent by SelectedIndex, so reordering a list changes the
            // stored values; for example, Processed is 2.
            cbStatus.Items.Clear();
            cbStatus.Items.Add("AtSource");
            cbStatus.Items.Add("AtWork");
            cbStatus.Items.Add("AtDestination");
            cbStatus.SelectedIndex = 0;

            cbMaterialStatus.Items.Clear();
            cbMaterialStatus.Items.Add("State-0");
            cbMaterialStatus.Items.Add("State-1");
            cbMaterialStatus.Items.Add("State-2");
            cbMaterialStatus.SelectedIndex = 0;

            cbProcState.Items.Clear();
            cbProcState.Items.Add("NeedsProcessing");
            cbProcState.Items.Add("InProcess");
            cbProcState.Items.Add("Processed");
            cbProcState.Items.Add("Aborted");
            cbProcState.Items.Add("Stopped");
            cbProcState.Items.Add("Rejected");
            cbProcState.Items.Add("Lost");
            cbProcState.SelectedIndex = 0;

            cbLocState.Items.Clear();
            cbLocState.Items.Add("Unoccupied");
            cbLocState.Items.Add("Occupied");
            cbLocState.SelectedIndex = 0;

            cbUsage.Items.Clear();
            cbUsage.Items.Add("Product");
            cbUsage.Items.Add("Test");
            cbUsage.Items.Add("Filler");
            cbUsage.SelectedIndex = 0;

            cbType.Items.Clear();
            cbType.Items.Add("Wafer");
            cbType.Items.Add("FlatPanel");
            cbType.Items.Add("CD");
            cbType.Items.Add("Mask");
            cbType.SelectedIndex = 0;

            cbIdStatus.Items.Clear();
            cbIdStatus.Items.Add("NotConfirmed");
            cbIdStatus.Items.Add("WaitingForHost");
            cbIdStatus.Items.Add("Confirmed");
            cbIdStatus.Items.Add("ConfirmationFailed");
            cbIdStatus.SelectedIndex = 0;

            cbSubstLoc.Items.Clear();
            for (int i = 0; i < 10; i++)
            {
                cbSubstLoc.Items.Add("LOC-" + i.ToString());
            }
            // The defaults are location LOC-2, history location LOC-2, source LOC-0 and
            // destination LOC-3.
            cbSubstLoc.SelectedIndex = 2;

            cbHLocId.Items.Clear();
            for (int i = 0; i < 10; i++)
            {
                cbHLocId.Items.Add("LOC-" + i.ToString());
            }
            cbHLocId.SelectedIndex = 2;

            cbSource.Items.Clear();
            for (int i = 0; i < 10; i++)
            {
                cbSource.Items.Add("LOC-" + i.ToString());
            }
            cbSource.SelectedIndex = 0;

            cbDest.Items.Clear();
            for (int i = 0; i < 10; i++)
            {
                cbDest.Items.Add("LOC-" + i.ToString());
            }
            cbDest.SelectedIndex = 3;
        }


        /// <summary>
        /// Uses a new DshLocHist only to get the current time text from GetTime.
        /// </summary>
        private string get_time_text()
        {
            DshLocHist w_hist = new DshLocHist();
            return w_hist.GetTime();
        }

        private void btnUpdateIn_Click(object sender, EventArgs e)
        {
            // Same result as double-clicking txtTimeIn.
            txtTimeIn.Text = get_time_text();

        }

        private void btnUpdateOut_Click(object sender, EventArgs e)
        {
            // Same result as double-clicking txtTimeOut.
            txtTimeOut.Text = get_time_text();
        }

        private void txtTimeIn_DoubleClick_1(object sender, EventArgs e)
        {
            // Wired to txtTimeIn.DoubleClick in the designer.
            txtTimeIn.Text = get_time_text();
        }

        private void txtTimeOut_DoubleClick_1(object sender, EventArgs e)
        {
            // Wired to txtTimeOut.DoubleClick in the designer.
            txtTimeOut.Text = get_time_text();
        }
    }
}
