' Runs an equipment-side SECS/HSMS engine from a Windows form. Start builds the engine from the
' communication and equipment definition files, sets the reserved variables, registers messages,
' starts polling and requests Enable. It then loads EC, SV, DV, V, CE and alarm IDs and names into
' parallel arrays that back the combo boxes. The user can then read, write and refresh variable
' values, list IDs, and send S6F11 event or S5F1 alarm reports, either with a completion callback
' or as a blocking send on a worker thread. Logging goes through SendMessage with a private
' message, so WndProc appends the text on the form's thread whoever logs. Shared flags set by
' callbacks and handlers decide the Enable/Cancel/Disable buttons, and the monitor timer applies
' them together with the HSMS lamp.
Imports System.Runtime.InteropServices
Imports DshEngClass

Namespace PrinoRix

''' <summary>
''' One form instance holds the engine, the ID lists and the log. The Shared members (fm, h_main,
''' the callback delegates, the button flags and LogList) let the Shared callback functions, which
''' get no form reference, still reach the form.
''' </summary>
Public Class formMain

    '----------------------------------------------------------------------------------------------------
    '   変数定義
    '----------------------------------------------------------------------------------------------------
    Private eng_class As DshEngine                      ' Engineのクラス
    ''' <summary>
    ''' poll_class is started in start_engine just before eng_class.start_poll is handed
    ''' poll.poll_event. btnStop_Click stops it before eng_class.stop, so polling is shut down
    ''' before the engine it feeds.
    ''' </summary>
    Public poll_class As poll = New poll                ' ポーリングのクラス

    ''' <summary>
    ''' fm is set in formMain_Load. Shared code such as callback_disable, and the handlers that
    ''' write fm.OutLog, reach the form's instance methods through it.
    ''' </summary>
    Public Shared fm As formMain                        ' main formのオブジェクトへの参照
    ''' <summary>
    ''' h_main is the target of every SendMessage in this class. It is captured in formMain_Load, so
    ''' log text and the comm-lamp message from callbacks and worker threads all arrive at this
    ''' form's WndProc.
    ''' </summary>
    Private Shared h_main As IntPtr                     ' main formのウインドウのハンドル

    ''' <summary>
    ''' These values match the cbSendMode item order. formMain_Load selects index 0, so the callback
    ''' mode is the default. btnS6F11_Click and btnS5F1_Click treat any index other than
    ''' X_MODE_CALLBACK as the blocking mode.
    ''' </summary>
    Private Const X_MODE_CALLBACK As Integer = 0        ' 送信モード : non-block
    Private Const X_MODE_WAIT As Integer = 1            ' 送信モード : block(wait)

    ''' <summary>
    ''' T_DELAY is the pause between the first and second read in btnRefresh_Click and
    ''' btnGetVal_Click, so the log shows "now" and "after" values one second apart.
    ''' </summary>
    Private Const T_DELAY As Integer = 1000             ' 値再取得までの待ち時間(ms)

    ''' <summary>
    ''' eng_active becomes True only at the end of btnStart_Click, after the ID lists are loaded.
    ''' The selection handlers return early while it is False, and formMain_FormClosing uses it to
    ''' decide whether the engine must be stopped.
    ''' </summary>
    Private eng_active As Boolean = False               'engine state

    '----------------------------------------------------------------------------------------------------
    '   値設定、S6F11, S5F1送信コマンドパラメータ
    '----------------------------------------------------------------------------------------------------
    Private Const X_EC  As Integer = 0      ' EC select (cbVSel)
    ''' <summary>
    ''' X_EC above and X_SV through X_V are cbVSel item positions. setup_cbV, disp_v_list,
    ''' get_vid_name, get_v_value, set_v_value and the value buttons all switch on
    ''' cbVSel.SelectedIndex against these constants, so the combo's item order must stay EC, SV,
    ''' DV, V.
    ''' </summary>
    Private Const X_SV  As Integer = 1      ' SV select (cbVSel)
    Private Const X_DV  As Integer = 2      ' DV select (cbVSel)
    Private Const X_V   As Integer = 3      ' V  select (cbVSel)
    Private Const X_S5F1 As Integer = 4     ' S5F1 Value get/set
    Private Const x_S6F11 As Integer = 5    ' S6F11 Value get/set

    ''' <summary>
    ''' VB array bounds are inclusive, so each (MAX_ID - 1) declaration below gives 256 slots
    ''' indexed 0 to 255. MAX_ID itself is passed to every get_id_list call as the capacity.
    ''' </summary>
    Private Const MAX_ID As Integer = 256
    '                                              ' ID情報を格納する変数    
    Private ecid_list(MAX_ID - 1) As UInt32
    ''' <summary>
    ''' Each ID array pairs with the name array of the same kind. Slot i of ecid_list and slot i of
    ''' ec_name_list describe the same item. The combo boxes receive the names in slot order, so a
    ''' combo box SelectedIndex is also the index into both arrays.
    ''' </summary>
    Private svid_list(MAX_ID - 1) As UInt32
    Private dvid_list(MAX_ID - 1) As UInt32
    Private vid_list(MAX_ID - 1) As UInt32
    Private alid_list(MAX_ID - 1) As UInt32
    Private ceid_list(MAX_ID - 1) As UInt32

    ''' <summary>
    ''' The names filled here are the text shown in cbV, cbCE and cbAL and printed by disp_id_list.
    ''' get_vid_name reads the name back by the same index as its ID.
    ''' </summary>
    Private ec_name_list(MAX_ID - 1) As String
    Private sv_name_list(MAX_ID - 1) As String
    Private dv_name_list(MAX_ID - 1) As String
    Private v_name_list(MAX_ID - 1) As String
    Private al_name_list(MAX_ID - 1) As String
    Private ce_name_list(MAX_ID - 1) As String

    ''' <summary>
    ''' Each count holds the return value of the matching get_id_list call. Every loop over the
    ''' lists runs from 0 to count - 1, so a count of 0 adds no combo items and prints only the list
    ''' header.
    ''' </summary>
    Private ecid_count As Integer = 0               ' ID数をカウント
    Private svid_count As Integer = 0
    Private dvid_count As Integer = 0
    Private vid_count As Integer = 0
    Private alid_count As Integer = 0
    Private ceid_count As Integer = 0

    ''' <summary>
    ''' Worked example: when the 3001st line is logged, LogList exceeds MAX_LOG_LINE, put_txtLog
    ''' removes the oldest 500 lines (LOG_MARGINE), and 2501 lines remain in LogList and in the
    ''' rebuilt txtLog.
    ''' </summary>
    Private Const MAX_LOG_LINE As Integer = 3000        ' Logに表示する最大行数
    Private Const LOG_MARGINE As Integer = 500          ' Logをこえ時に削除する行数


    ' Log表示のための定数
    Private Const WM_log As Integer = 2100              ' ログ 表示のための ウインドウメッセージ
    ''' <summary>
    ''' WM_log (2100) and WM_comm (2101) fall in the WM_USER to 0x7FFF range that Windows leaves for
    ''' a window class's private messages. WndProc turns WM_log into a log line and WM_comm into a
    ''' lit comm lamp.
    ''' </summary>
    Private Const WM_comm As Integer = WM_log + 1        ' 通信確立のため ウインドウメッセージ


    ' logmon2.exe のパス
    Private Const LogMonEXE As String = "..\logmon2\logmon2.exe"


    '----------------------------------------------------------------------------------------------------
    '   コンストラクター
    '---------------------------------------------------------------------------------------------------- 
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub


    '----------------------------------------------------------------------------------------------------
    '   formMain_Load() - 
    '----------------------------------------------------------------------------------------------------
    Private Sub formMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' fm and h_main are set first, because the later steps and every Shared callback rely on
        ' them to reach the form.
        fm = Me
        ' Reading Me.Handle returns the form's window handle and creates the handle if it does not
        ' exist yet. Every SendMessage in this class posts to this handle.
        h_main = Me.Handle

        ' Before the engine runs, only Start is usable. btnStart_Click and btnStop_Click swap the
        ' two buttons.
        btnStart.Enabled = True
        btnStop.Enabled = False

        ' Both lamps start gray. timer_monitor_Tick turns lampHSMS lime while the HSMS state is
        ' selected, and WM_comm from callback_enable turns lampComm lime.
        lampHSMS.BackColor = Color.DarkGray
        lampComm.BackColor = Color.DarkGray


        ' InitLog clears txtLog and the LogList line store, so the log starts empty.
        InitLog()

        ' The value, S6F11 and S5F1 groups stay disabled until btnStart_Click has loaded the ID
        ' lists that their combo boxes use.
        grpV.Enabled = False                '値設定 
        grpS6F11.Enabled = False            ' S6F11送信
        grpS5F1.Enabled = False             ' S5F1送信

        ' All three enable-control buttons start off. The flags are only stored by
        ' set_btnEnableState; btnEnableControl is what copies them onto the buttons.
        set_btnEnableState(False, False, False)
        btnEnableControl()

        ' Index 0 equals X_MODE_CALLBACK, so sends start in the non-blocking callback mode.
        cbSendMode.SelectedIndex = 0        ' ｺﾏﾝﾄﾞ送信モードの設定

        btnStart.Focus()                    ' ｴﾝｼﾞﾝ開始ボタンにActiveのｼｸﾞﾅﾙをONにする。
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   formMain_FormClosing - applicationの終了処理(WindowClosing Event)
    '----------------------------------------------------------------------------------------------------
    Private Sub formMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The timer is turned off first, so timer_monitor_Tick cannot read
        ' eng_class.HSMS_selection_state while the engine is stopping or after it has stopped.
        timer_monitor.Enabled = False

        ' When the engine is running, closing reuses the Stop handler to stop polling and the
        ' engine. When it never started, there is nothing to stop.
        If eng_active = True Then
            btnStop_Click(sender, e)
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnStart_Click() - ｴﾝｼﾞﾝの開始
    '----------------------------------------------------------------------------------------------------
    Private Sub btnStart_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles btnStart.Click
        Dim ei As Integer

        ' start_engine logs the reason for a failure and returns -1. The UI is then left in its
        ' stopped layout, so Start can be tried again.
        ei = start_engine()
        If ei < 0 Then
            Return
        End If
        OutLog("* engine start OK ")

        ' From here the engine is running: Stop replaces Start and the three function groups open.
        btnStart.Enabled = False
        btnStop.Enabled = True

        grpV.Enabled = True             ' 変数値設定
        grpS6F11.Enabled = True         ' S6F11送信
        grpS5F1.Enabled = True          ' S5F1送信

        ' The value, CE and alarm lists are loaded before eng_active is set. Any selection events
        ' raised while the combos are filled therefore return early instead of querying values.
        setup_V_group()                 ' 値設定項目の設定
        setup_CE_group()                ' CE一覧、Link情報の設定
        setup_AL_group()                ' AL一覧の設定

        ' The timer starts refreshing the HSMS lamp and the enable-control buttons once per tick.
        timer_monitor.Enabled = True
        ' eng_active must be True before the next call, because cbV_SelectedIndexChanged returns
        ' at once while it is False.
        eng_active = True

        ' This shows the value of the first entry in the freshly loaded list. Because it passes
        ' sel_flag 1 through get_v_value, nothing is written to the log.
        cbV_SelectedIndexChanged(sender, e)

        ' This applies the flags left by start_engine, which leave only Disable usable.
        btnEnableControl()


    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnStop_Click() - ｴﾝｼﾞﾝ停止
    '----------------------------------------------------------------------------------------------------
    Private Sub btnStop_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnStop.Click

        ' Stop is disabled first, so the button cannot be pressed again while the shutdown runs.
        btnStop.Enabled = False

        ' Polling is stopped before the engine itself.
        poll_class.stop_poll()
        eng_class.stop()

        ' Enable, Cancel and Disable are offered again by the next start.
        set_btnEnableState(False, False, False)
        ' With all three flags False, Enable, Cancel and Disable are greyed until the next start.
        btnEnableControl()

        btnStart.Enabled = True

        ' The comm lamp goes gray here. lampHSMS is only updated by timer_monitor_Tick, so it
        ' keeps its last color.
        lampComm.BackColor = Color.DarkGray

        grpV.Enabled = False                '値設定 
        grpS6F11.Enabled = False            ' S6F11送信
        grpS5F1.Enabled = False             ' S5F1送信

        ' With eng_active False, the selection handlers stop creating value wrappers, and a later
        ' FormClosing skips the stop.
        eng_active = False

        OutLog("---- 停止しました。")
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   start_engine() - ｴﾝｼﾞﾝの開始
    '----------------------------------------------------------------------------------------------------
    Private Shared COMM_DEF As String = "\DshEng4\cnf\comm.def"                      ' 通信定義ファイルパス
    ''' <summary>
    ''' Both definition paths begin with a backslash, so Windows resolves them from the root of the
    ''' current drive rather than from the program's folder.
    ''' </summary>
    Private Shared EQUIP_CNF As String = "\DshEng4\cnf\equip.cnf"                    ' 機器定義ファイルパス

    ''' <summary>
    ''' start_engine runs the start sequence and returns 0 when every step passed, or -1 after
    ''' logging the step that failed. The order is: build the engine from the two files, start it,
    ''' set the reserved IDs, register messages, start both polling layers, then request Enable. Do
    ''' ... Loop While False runs the body once; Exit Do jumps straight to Return -1.
    ''' </summary>
    Private Function start_engine() As Integer
        Dim ei As Integer

        Do
            ' ---- Instance生成 -----
            ' 通信定義読込
            eng_class = New DshEngine(COMM_DEF, EQUIP_CNF)

            ' ID Load
            ei = eng_class.start(0)
            ' A failed start only logs and exits, because the engine has not started and there is
            ' nothing to stop.
            If ei < 0 Then
                OutLog("??? DSHEng4 Engine start error = " + ei.ToString())
                Exit Do
            End If

            ' Reserved IDs are set only on a started engine. If they fail, the engine started
            ' above is stopped before returning -1.
            ei = set_reserved_vid()
            If ei < 0 Then
                OutLog("??? DSHEng4 Engine Reserved VID setting error = " + ei.ToString())
                eng_class.stop()
                Exit Do
            End If

            ' The engine instance is handed to SECS2_MsgReg before set_SECS2_msg is called on it,
            ' so that call works on this engine.
            Dim msg_reg As SECS2_MsgReg = New SECS2_MsgReg()
            msg_reg.eng_class = eng_class
            msg_reg.set_SECS2_msg()

            '----- Polling 開始 -----
            poll_class.start_poll()

            ' The engine's own polling is given poll.poll_event only after poll_class has been
            ' started.
            eng_class.start_poll(poll.poll_event)

            '----- Enable -----
            eng_class.enable(cback_enable, 111)
            ' While the Enable request is pending, only Disable is offered. callback_enable sets
            ' the same state again when it reports success.
            set_btnEnableState(False, False, True)

            ' Return 0 leaves the function from inside the block, so Return -1 below is reached
            ' only through an Exit Do.
            Return 0        ' 正常
        Loop While False
        Return -1           ' error
    End Function

    '----------------------------------------------------------------------------------------------------
    '   callback_enable() -1　Enable()のコールバック関数
    '----------------------------------------------------------------------------------------------------
    Private Shared cback_enable As New DshCallback.callback_enable(AddressOf callback_enable)

    ''' <summary>
    ''' callback_enable builds the log text itself and sends it with SendMessage to h_main.
    ''' SendMessage waits until WndProc has copied the string, so freeing the memory right after it
    ''' returns is in order. An end_status of 0 lights the comm lamp through WM_comm and leaves only
    ''' Disable enabled; any other status is only logged. It always returns 0.
    ''' </summary>
    Private Shared Function callback_enable(ByVal end_status As Integer, _
                                            ByVal upara As UInt32) As Integer
        Dim msg As IntPtr = Marshal.StringToCoTaskMemAnsi( _
                    "  ! enable callback() end_status = " + end_status.ToString() + vbLf)
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)

        ' The flag change here shows up on the buttons at the next timer tick, when
        ' btnEnableControl runs.
        If (end_status = 0) Then
            SendMessage(h_main, WM_comm, 1, 0)
            set_btnEnableState(False, False, True)
        End If

        Return 0
    End Function


    '----------------------------------------------------------------------------------------------------
    '   set_reserved_vid() - 予約変数の設定ID
    '----------------------------------------------------------------------------------------------------
    Private Function set_reserved_vid() As Integer
        ' set_reserved_vid sets five reserved ID pairs in order: one CE, two EC and two SV. Each
        ' call passes a reserved-ID constant and the DV ID tied to it. The first failure stops the
        ' sequence, and error_str records its name for the log.
        Dim ei As Integer
        Dim error_str As String = ""

        Do
            '------ CEID ------
            ' reserved ce setting
            ei = eng_class.set_reserved_ceid(DV.CEX_RSV_COMMUNICATING, DV.CEX_COMMUNICATING)
            ' A failed call leaves the pairs already set in place. start_engine then stops the
            ' engine.
            If ei < 0 Then
                error_str = "CEX_RSV_COMMUNICATING"
                Exit Do
            End If

            '------ ECID ------
            ei = eng_class.set_reserved_ecid(DV.ECX_RSV_MDLN, DV.ECX_MDLN)
            If ei < 0 Then
                error_str = "ECX_RSV_MDLN"
                Exit Do
            End If

            ei = eng_class.set_reserved_ecid(DV.ECX_RSV_SOFTREV, DV.ECX_SOFTREV)
            If ei < 0 Then
                error_str = "ECX_RSV_SOFTREV"
                Exit Do
            End If


            '------ SVID ------
            ' reserved sv setting
            ei = eng_class.set_reserved_svid(DV.SVX_RSV_CLOCK, DV.SVX_CLOCK)
            If ei < 0 Then
                error_str = "SVX_RSV_CLOCK"
                Exit Do
            End If

            ei = eng_class.set_reserved_svid(DV.SVX_RSV_COMMUNICATING, DV.SVX_COMMUNICATING)
            If ei < 0 Then
                error_str = "SVX_RSV_COMMUNICATING"
                Exit Do
            End If

            ' Return 0 is reached only when all five calls succeeded.
            Return 0

        Loop While False

        ' Only Exit Do reaches this point, so ei is negative here. For example, a failed
        ' SVX_RSV_CLOCK call logs "SVX_RSV_CLOCK".
        If ei < 0 Then
            OutLog("予約変数設定ｴﾗｰ : " + error_str)
        End If

        Return -1

    End Function

    '----------------------------------------------------------------------------------------------------
    '   timer_monitor_Tick() - state monitor for 1 second
    '----------------------------------------------------------------------------------------------------
    Private Sub timer_monitor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer_monitor.Tick
        ' On each timer tick, the HSMS selection state is read into the lamp: lime when selected,
        ' gray for any other state.
        Dim state As Integer

        '--- lampHSMS ---------------
        state = eng_class.HSMS_selection_state
        If state = DshEngine.HSMS_SEL_SELECTED Then
            lampHSMS.BackColor = Color.Lime
        Else
            lampHSMS.BackColor = Color.DarkGray
        End If

        ' The enable-control flags are applied here each tick, which is how changes made by the
        ' Shared callbacks reach the buttons.
        btnEnableControl()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   V関連            
    '----------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------
    '   setup_V_group() - ID List variable Load and setting
    '----------------------------------------------------------------------------------------------------
    Private Sub setup_V_group()

        '- cbVSel -

        cbVSel.SelectedIndex = 0

        ' cbVSel is reset to EC (index 0) above. Because eng_active is still False at this point,
        ' its change handlers return early. Each wrapper created without an ID fills its ID and
        ' name arrays, up to MAX_ID entries, and returns the count.
        Dim Ec_class As DshEC = New DshEC()
        ecid_count = Ec_class.get_id_list(ecid_list, ec_name_list, MAX_ID)
        ' Each wrapper is disposed right after listing; the arrays keep the IDs and names.
        Ec_class.Dispose()

        Dim sv_class As DshSV = New DshSV()
        svid_count = sv_class.get_id_list(svid_list, sv_name_list, MAX_ID)
        sv_class.Dispose()

        Dim dv_class As DshDV = New DshDV()
        dvid_count = dv_class.get_id_list(dvid_list, dv_name_list, MAX_ID)
        dv_class.Dispose()

        Dim v_class As DshV = New DshV()
        vid_count = v_class.get_id_list(vid_list, v_name_list, MAX_ID)
        v_class.Dispose()

        ' setup_cbV fills cbV from the list chosen in cbVSel, which is the EC list at this point.
        setup_cbV()

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   setup_cbV() - V select change -> setup cbV
    '----------------------------------------------------------------------------------------------------
    Private Sub setup_cbV()

        ' cbV is cleared and refilled in array order, which keeps combo positions equal to array
        ' indexes. Case Else handles X_V and any other index with the V lists.
        cbV.Items.Clear()

        Dim i As Integer
        Dim sel As Integer = cbVSel.SelectedIndex

        Select Case sel

            Case X_EC
                For i = 0 To ecid_count - 1
                    cbV.Items.Add(ec_name_list(i))
                Next
                ' The first name becomes the combo text so a value can be fetched right away. The
                ' same happens in each branch below.
                cbV.Text = ec_name_list(0)

            Case X_SV
                For i = 0 To svid_count - 1
                    cbV.Items.Add(sv_name_list(i))
                Next
                cbV.Text = sv_name_list(0)

            Case X_DV
                For i = 0 To dvid_count - 1
                    cbV.Items.Add(dv_name_list(i))
                Next
                cbV.Text = dv_name_list(0)

            Case Else
                For i = 0 To vid_count - 1
                    cbV.Items.Add(v_name_list(i))
                Next
                cbV.Text = v_name_list(0)

        End Select

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   disp_v_list() - display V of List 
    '----------------------------------------------------------------------------------------------------
    Private Sub disp_v_list()
        ' disp_v_list prints the ID list for the kind selected in cbVSel. As in setup_cbV, any
        ' index not matched above falls to the V lists.
        Select Case cbVSel.SelectedIndex
            Case X_EC
                disp_id_list("EC", ecid_list, ec_name_list, ecid_count)
            Case X_SV
                disp_id_list("SV", svid_list, sv_name_list, svid_count)
            Case X_DV
                disp_id_list("DV", dvid_list, dv_name_list, dvid_count)
            Case Else
                disp_id_list("V ", vid_list, v_name_list, vid_count)
        End Select
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   cbVSel_Click() - when V select clicked, cbV setting & V-value get
    '----------------------------------------------------------------------------------------------------
    Private Sub cbVSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbVSel.Click
        ' cbVSel_SelectedValueChanged below runs the same steps for value changes, so one user
        ' action can run both.
        If eng_active = False Then Return

        ' cbV is refilled before the value is read, so the read uses the new kind's list.
        setup_cbV()

        ' Reading the value here passes sel_flag 1, so browsing does not add lines to the log.
        Dim str As String = get_v_value(cbVSel.SelectedIndex, 0, 1)
        txtVVal.Text = str
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   cbV_SelectedIndexChanged() - when V selection changed, V-value get
    '----------------------------------------------------------------------------------------------------
    Private Sub cbV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbV.SelectedIndexChanged
        ' It does nothing until the engine is active.
        If eng_active = False Then Return

        ' This runs for every change of the cbV selection once the engine is active, and only
        ' updates txtVVal without logging.
        Dim str As String = get_v_value(cbVSel.SelectedIndex, 0, 1)
        txtVVal.Text = str
    End Sub


    '----------------------------------------------------------------------------------------------------
    '   btnVList_Click() - V一覧表示
    '----------------------------------------------------------------------------------------------------
    Private Sub btnVList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVList.Click
        disp_v_list()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnVGet_Click() - V値取得
    '----------------------------------------------------------------------------------------------------
    Private Sub btnVGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVGet.Click
        ' Passing flag 0 and sel_flag 0 makes get_v_value log a "Value GET" header with the name
        ' and the value.
        Dim str As String = get_v_value(cbVSel.SelectedIndex, 0, 0)
        txtVVal.Text = str

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnVSet_Click() - V値設定
    '----------------------------------------------------------------------------------------------------
    Private Sub btnVSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVSet.Click
        ' set_v_value writes the txtVVal text to the selected item, then re-reads and logs it.
        set_v_value(cbVSel.SelectedIndex)
    End Sub


    '----------------------------------------------------------------------------------------------------
    '   get_v_value() - V 値を表示
    '----------------------------------------------------------------------------------------------------
    Private Function get_v_value(ByVal index As Integer, _
                                 ByVal flag As Integer, _
                                 ByVal sel_flag As Integer) As String
        ' flag         : 0:get  1:set
        ' sel_flag : 0: not selection changed,  1: selection changed    

        Dim ret_str As String = ""

        ' The cbV position indexes the parallel ID and name arrays of the kind given by index.
        ' get_vid_name returns the name and writes the ID through its ByRef argument.
        Dim cb_x As Integer = cbV.SelectedIndex
        Dim id As UInt32 = 0
        Dim name As String = get_vid_name(index, cb_x, id)

        ' For each kind, a wrapper is built for one ID, its raw value is turned into text using
        ' the wrapper's format, and the wrapper is disposed. An index outside X_EC to X_V leaves
        ' ret_str empty.
        Select Case index
            Case X_EC
                Dim Ec_class As DshEC = New DshEC(id)
                ret_str = DshLib.ptr_to_string(Ec_class.value, Ec_class.format)
                Ec_class.Dispose()

            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)
                ret_str = DshLib.ptr_to_string(sv_class.value, sv_class.format)
                sv_class.Dispose()

            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)
                ret_str = DshLib.ptr_to_string(dv_class.value, dv_class.format)
                dv_class.Dispose()

            Case X_V
                Dim v_class As DshV = New DshV(id)
                ret_str = DshLib.ptr_to_string(v_class.value, v_class.format)
                v_class.Dispose()

        End Select

        ' txtVVal is set here as well as by the callers that assign the return value, so either
        ' route shows the same text.
        txtVVal.Text = ret_str

        ' Only sel_flag 0 writes to the log; flag then picks the GET or SET header.
        If sel_flag = 0 Then
            If flag = 0 Then
                OutLog("----- Value GET -----")
            Else
                OutLog("----- Value SET -----")
            End If
            OutLog(" name  = " + name)
            OutLog(" value = " + ret_str)
        End If

        Return ret_str
    End Function

    '----------------------------------------------------------------------------------------------------
    '   set_v_value()    - V 値を設定
    '----------------------------------------------------------------------------------------------------
    Private Function set_v_value(ByVal index As Integer) As String
        ' The text box content is the new value. It is converted according to the format the
        ' engine reports for this ID.
        Dim ret_str As String = txtVVal.Text
        Dim cb_x As Integer = cbV.SelectedIndex
        Dim id As UInt32 = 0
        Dim ei As Integer = -1
        ' value stays IntPtr.Zero when index matches no case, which skips both the free and the
        ' re-read at the end.
        Dim value As IntPtr = IntPtr.Zero

        Dim name As String = get_vid_name(index, cb_x, id)

        Select Case index
            Case X_EC
                Dim ec_class As DshEC = New DshEC(id)
                ' StringToFormatData turns the text into data of the item's format and returns a
                ' pointer. That pointer is released below with FreeCoTaskMem after set_value has
                ' used it.
                value = DshLib.StringToFormatData(ret_str, ec_class.format)
                ei = ec_class.set_value(value)
                ec_class.Dispose()

            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)
                value = DshLib.StringToFormatData(ret_str, sv_class.format)
                ei = sv_class.set_value(value)
                sv_class.Dispose()

            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)
                value = DshLib.StringToFormatData(ret_str, dv_class.format)
                ei = dv_class.set_value(value)
                dv_class.Dispose()

            Case X_V
                Dim v_class As DshV = New DshV(id)
                value = DshLib.StringToFormatData(ret_str, v_class.format)
                ei = v_class.set_value(value)
                v_class.Dispose()
        End Select

        ' A negative result is logged with a hint to check the item's min and max values. The text
        ' box is not reset.
        If ei < 0 Then
            OutLog("!! 設定ｴﾗｰ ei=" + ei.ToString() + " min, max値を確認をしてください。")
        End If

        ' The converted buffer is freed and the value is read back with flag 1. The log then shows
        ' a "Value SET" header with the value the engine holds now, even after a failed set.
        If value <> IntPtr.Zero Then
            Marshal.FreeCoTaskMem(value)
            get_v_value(index, 1, 0)
        End If

        Return ret_str
    End Function

    '----------------------------------------------------------------------------------------------------
    '   value information display 
    '----------------------------------------------------------------------------------------------------
    Private Sub btnGetInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetInfo.Click
        ' The details of the selected item are shown through disp_v_info, one method per wrapper
        ' kind. Each wrapper is disposed after it has been displayed.
        Dim id As UInt32 = 0
        Dim name As String
        Dim sel As Integer = cbVSel.SelectedIndex
        Dim cb_x As Integer = cbV.SelectedIndex

        name = get_vid_name(sel, cb_x, id)

        Select Case sel
            Case X_EC
                Dim ec_class As DshEC = New DshEC(id)
                disp_v_info.disp_DshEC(ec_class)
                ec_class.Dispose()
            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)
                disp_v_info.disp_DshSV(sv_class)
                sv_class.Dispose()
            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)
                disp_v_info.disp_DshDV(dv_class)
                dv_class.Dispose()
            Case X_V
                Dim v_class As DshV = New DshV(id)
                disp_v_info.disp_DshV(v_class)
                v_class.Dispose()
        End Select

    End Sub


    ''' <summary>
    ''' get_v_value() and set_v_value()から呼ばれる。
    ''' id と valueの名前をもらうための関数
    ''' </summary>
    Private Function get_vid_name(ByVal index As Integer, _
                                  ByVal cb_x As Integer, _
                                  ByRef id As UInt32) As String
        ' id is reset to 0 first, so an index outside X_EC to X_V returns ID 0 and an empty name.
        ' cb_x must be a valid array position, which the combo order keeps true.
        Dim name As String = ""

        id = 0
        Select Case index
            Case X_EC
                id = ecid_list(cb_x)
                name = ec_name_list(cb_x)
            Case X_SV
                id = svid_list(cb_x)
                name = sv_name_list(cb_x)
            Case X_DV
                id = dvid_list(cb_x)
                name = dv_name_list(cb_x)
            Case X_V
                id = vid_list(cb_x)
                name = v_name_list(cb_x)
        End Select
        Return name
    End Function


    '----------------------------------------------------------------------------------------------------
    '   CE 及び CE-Link                  
    '----------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------
    '   setup_CE_group() - setup cbCE
    '----------------------------------------------------------------------------------------------------
    Private Sub setup_CE_group()

        ' The CE IDs and names are loaded like the value lists and shown in cbCE in array order.
        Dim ce As DshCE = New DshCE()
        ceid_count = ce.get_id_list(ceid_list, ce_name_list, MAX_ID)

        cbCE.Items.Clear()

        ' The count check keeps cbCE's text empty when no CE IDs were returned.
        If ceid_count > 0 Then
            Dim i As Integer
            For i = 0 To ceid_count - 1
                cbCE.Items.Add(ce_name_list(i))
            Next

            cbCE.Text = ce_name_list(0)
        End If

        ' The wrapper is disposed after listing; the CE arrays keep the data.
        ce.Dispose()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnCEList_Click() - CE一覧表示
    '----------------------------------------------------------------------------------------------------
    Private Sub btnCEList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCEList.Click
        ' disp_id_list prints the stored CE IDs and names; the engine is not queried again.
        disp_id_list("CE", ceid_list, ce_name_list, ceid_count)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnLink_Click   -
    '   - DshLinkクラスを作成して内容を表示する。
    '----------------------------------------------------------------------------------------------------
    Private Sub btnLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLink.Click
        Dim ei As Integer
        Dim linkcls As DshCE
        Dim content As DshCeContent

        ' The cbCE position indexes ceid_list, because setup_CE_group added the names in array
        ' order.
        Dim ceid As UInt32 = ceid_list(cbCE.SelectedIndex)

        ' LinkのCE情報を取得する。
        linkcls = New DshCE(ceid)
        content = New DshCeContent()

        ' get_content fills content for this CE. The return code is always logged, and the content
        ' is displayed only when it is 0.
        ei = linkcls.get_content(content)
        OutLog("  get_content() ei=" + ei.ToString())

        If ei = 0 Then      ' 情報を取得できた場合
            disp_ce_info.disp_DshCeContent(content)
            content.Dispose()
        End If
        ' The CE wrapper is disposed whether or not get_content succeeded.
        linkcls.Dispose()

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnS6F11_Click() - take cbCE & SendMode and call send function
    '----------------------------------------------------------------------------------------------------
    Private Sub btnS6F11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS6F11.Click
        ' The send mode and the CE position are read on the UI thread, before either send path
        ' runs.
        Dim sel As Integer = cbSendMode.SelectedIndex
        Dim index As Integer = cbCE.SelectedIndex

        ' Callback mode sends from the UI thread and reports completion through
        ' callback_NotifyEvent. Any other mode runs send_wait on a new thread, so the form keeps
        ' responding while it waits.
        If sel = X_MODE_CALLBACK Then
            send_s6f11(index)
        Else
            send_wait_s6f11(index)
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   send_s6f11   - Send S6F11
    '----------------------------------------------------------------------------------------------------
    Private Sub send_s6f11(ByVal ceid_index As Integer)

        Dim ei As Integer
        Dim s6f11_msg As DshS6F11Send       ' S6F11

        ' The CE position is turned into the CE ID that the S6F11 message is built for.
        Dim ceid As UInt32 = ceid_list(ceid_index)

        s6f11_msg = New DshS6F11Send(ceid)
        ' The send takes the Shared cback_s6f11 delegate and 611 as its last argument. The
        ' completion status arrives later in callback_NotifyEvent.
        ei = s6f11_msg.send(cback_s6f11, 611)

        ' The log shows the ID, the name and the return code of the send call itself.
        OutLog("  send_s6f11() ceid  = " + ceid.ToString + "  " + ce_name_list(ceid_index))
        OutLog("    ei = " + ei.ToString)

        ' The message object is disposed right after sending; completion is still reported through
        ' the Shared delegate.
        s6f11_msg.Dispose()
    End Sub


    '----------------------------------------------------------------------------------------------------
    '   send_s6f11 - Callback   - Send S6F11 の Callback()関数
    '----------------------------------------------------------------------------------------------------
    Private Shared cback_s6f11 As New DshCallback.callback_s6f11(AddressOf callback_NotifyEvent)

    ''' <summary>
    ''' callback_NotifyEvent logs the end status through SendMessage in the same way as
    ''' callback_enable. Both branches below are empty, so success and failure take no further
    ''' action, and 0 is returned.
    ''' </summary>
    Private Shared Function callback_NotifyEvent(ByVal end_status As Integer, _
                                                 ByVal ceid As System.UInt32, _
                                                 ByVal upara As UInt32) As Integer
        Dim msg As IntPtr = Marshal.StringToCoTaskMemAnsi( _
                      "  ! S6F11 send Callback() end_status = " + end_status.ToString())
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)

        If (end_status = 0) Then
            '  Endstatus = 0 successful
        Else
            ' Endstatus failed
        End If
        Return 0
    End Function

    '----------------------------------------------------------------------------------------------------
    '   send_wait_s6f11() - S6F11 send_w
    '----------------------------------------------------------------------------------------------------
    Private Sub send_wait_s6f11(ByVal ceid_index As Integer)
        ' The CE ID is resolved on the UI thread, and only the ID is passed to the worker thread.
        Dim ceid As UInt32 = ceid_list(ceid_index)

        ' Each click starts its own thread. Start passes the ID boxed as Object, and the thread
        ' unboxes it.
        Dim th As New Threading.Thread(AddressOf s6f11_thread)
        th.Start(ceid)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   S6F11_thread() - S6F11 send_wait() を実行するスレッド
    '----------------------------------------------------------------------------------------------------
    Private Sub s6f11_thread(ByVal para As Object)
        Dim ei As Integer
        ' CType unboxes the UInt32 passed by send_wait_s6f11.
        Dim ceid As UInt32 = CType(para, UInt32)
        ' The DshCE wrapper is used only to put the CE name in the log.
        Dim ce As DshCE = New DshCE(ceid)
        Dim msg As IntPtr
        Dim send_s6f11_wait As DshS6F11Send       ' S6F11


        send_s6f11_wait = New DshS6F11Send(ceid)

        ' send_wait blocks this worker thread until the send ends, and its result is logged below.
        ei = send_s6f11_wait.send_wait(ceid)

        ' The log lines go through SendMessage to h_main, so WndProc appends them on the form's
        ' thread while this thread waits. The ANSI copy is freed once SendMessage returns.
        msg = Marshal.StringToCoTaskMemAnsi("  S6F11 send_wait() ceid =" + ceid.ToString() + "  " + ce.name)
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)
        msg = Marshal.StringToCoTaskMemAnsi("    ei = " + ei.ToString())
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)

        ' Both wrappers are disposed before the thread ends.
        ce.Dispose()
        send_s6f11_wait.Dispose()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   AL関連
    '----------------------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------------------
    '   setup_AL_group() - setup cbAL
    '----------------------------------------------------------------------------------------------------
    Private Sub setup_AL_group()

        ' The alarm IDs and names are loaded like the CE list, and cbAL shows them in array order.
        Dim al As DshAlarm = New DshAlarm()
        alid_count = al.get_id_list(alid_list, al_name_list, MAX_ID)

        cbAL.Items.Clear()

        ' The count check keeps cbAL's text empty when no alarms were returned.
        If alid_count > 0 Then
            Dim i As Integer

            For i = 0 To alid_count - 1
                cbAL.Items.Add(al_name_list(i))
            Next

            cbAL.Text = al_name_list(0)
        End If

        al.Dispose()

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnALList_Click() - AL一覧表示
    '----------------------------------------------------------------------------------------------------
    Private Sub btnALList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnALList.Click
        ' This prints the stored alarm IDs and names.
        disp_id_list("AL", alid_list, al_name_list, alid_count)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnS5F1_Click() - modeに応じて実際のS5F1送信関数を呼ぶ
    '----------------------------------------------------------------------------------------------------
    Private Sub btnS5F1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS5F1.Click
        ' The routing matches btnS6F11_Click: callback mode sends at once, any other mode sends on
        ' a worker thread.
        Dim sel As Integer = cbSendMode.SelectedIndex
        Dim index As Integer = cbAL.SelectedIndex

        If sel = X_MODE_CALLBACK Then
            send_s5f1(index)
        Else
            send_wait_s5f1(index)
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   send_s5f1()   - Send S5F1
    '----------------------------------------------------------------------------------------------------
    Private Sub send_s5f1(ByVal alid_index As Integer)
        Dim ei As Integer
        Dim s5f1_msg As DshS5F1Send       ' S5F1

        ' The cbAL position indexes alid_list, because setup_AL_group added the names in array
        ' order.
        Dim alid As UInt32 = alid_list(alid_index)

        s5f1_msg = New DshS5F1Send(alid)
        ' Each send passes DshAlarm.ALCD_SET as the alarm code, together with the Shared callback
        ' and 611.
        ei = s5f1_msg.send(DshAlarm.ALCD_SET, cback_s5f1, 611)

        OutLog("  send_s5f1() alid  = " + alid.ToString + "  " + al_name_list(alid_index))
        OutLog("    ei = " + ei.ToString)

        s5f1_msg.Dispose()
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   send_s5f1 - Callback   - Send S5F1 の Callback()関数
    '----------------------------------------------------------------------------------------------------
    Private Shared cback_s5f1 As New DshCallback.callback_s5f1(AddressOf callback_AlarmSend)

    ''' <summary>
    ''' callback_AlarmSend only logs the end status through SendMessage, and returns 0 for either
    ''' outcome.
    ''' </summary>
    Private Shared Function callback_AlarmSend(ByVal end_status As Integer, _
                                                 ByVal alid As System.UInt32, _
                                                 ByVal upara As UInt32) As Integer
        Dim msg As IntPtr = Marshal.StringToCoTaskMemAnsi( _
                      "  ! S5F1 send Callback() end_status = " + end_status.ToString())
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)

        If (end_status = 0) Then
            '  Endstatus = 0 successful
        Else
            ' Endstatus failed
        End If
        Return 0
    End Function

    '----------------------------------------------------------------------------------------------------
    '   send_wait_s5f1() - S5F1 send_w
    '----------------------------------------------------------------------------------------------------
    Private Sub send_wait_s5f1(ByVal alid_index As Integer)
        ' The alarm ID is resolved on the UI thread, and the new thread receives it boxed.
        Dim alid As UInt32 = alid_list(alid_index)

        Dim th As New Threading.Thread(AddressOf s5f1_thread)
        th.Start(alid)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   S5F1_thread() - S5F1 send_wait() を実行するスレッド
    '----------------------------------------------------------------------------------------------------
    Private Sub s5f1_thread(ByVal para As Object)
        Dim ei As Integer
        ' The alarm ID is unboxed, and a DshAlarm wrapper is built to supply the alarm name for
        ' the log.
        Dim alid As UInt32 = CType(para, UInt32)
        Dim al As DshAlarm = New DshAlarm(alid)
        Dim msg As IntPtr
        Dim send_s5f1_wait As DshS5F1Send       ' S5F1

        send_s5f1_wait = New DshS5F1Send(alid)

        ' send_wait blocks this thread, sending the alarm with the same ALCD_SET code as the
        ' callback path.
        ei = send_s5f1_wait.send_wait(alid, DshAlarm.ALCD_SET)

        msg = Marshal.StringToCoTaskMemAnsi("  S5F1 send_wait() alid =" + alid.ToString() + "  " + al.name)
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)
        msg = Marshal.StringToCoTaskMemAnsi("    ei = " + ei.ToString())
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)

        al.Dispose()
        send_s5f1_wait.Dispose()
    End Sub


    '----------------------------------------------------------------------------------------------------
    '   ID List display       
    '----------------------------------------------------------------------------------------------------
    Private Sub disp_id_list(ByVal caption As String, _
                             ByVal id_list() As UInt32, _
                             ByVal name_list() As String, _
                             ByVal count As Integer)
        ' disp_id_list writes a header, then one line per entry. Each line is built from three
        ' spaces, the index padded by LeftPad to width 3, ". = ", the ID padded to width 5, a
        ' space, the name and vbLf.
        Dim i As Integer

        OutLog(" === " + caption + " ID & Name list ===")
        ' With a count of 3, rows 0, 1 and 2 are printed; with 0, only the header is printed.
        For i = 0 To count - 1
            OutLog( _
                "   " & _
                DshLib.LeftPad(i.ToString(), 3) & _
                ". = " & _
                DshLib.LeftPad(id_list(i).ToString(), 5) & _
                " " & _
                name_list(i) & _
                vbLf)
        Next

    End Sub


    '----------------------------------------------------------------------------------------------------
    '   OutLog display
    '----------------------------------------------------------------------------------------------------
    Public Shared LogList As New ListBox
    ''' <summary>
    ''' log_count is reset by InitLog and incremented by put_txtLog. LogList, a ListBox created in
    ''' code, is the line store that txtLog is rebuilt from.
    ''' </summary>
    Private Shared log_count As Integer = 0


    '----------------------------------------------------------------------------------------------------
    '   InitLog() - Log init function
    '----------------------------------------------------------------------------------------------------
    Public Sub InitLog()
        ' The text box and the line store are cleared together, so a later trim rebuilds only
        ' lines logged after the clear.
        txtLog.Clear()
        LogList.Items.Clear()
        log_count = 0
    End Sub


    '----------------------------------------------------------------------------------------------------
    '   OutLog()       Log出力
    '   表示のためにWindowsのメッセージを使用する。
    '----------------------------------------------------------------------------------------------------
    Public Sub OutLog(ByVal str As String)
        ' OutLog copies the string into COM task memory as ANSI and hands its pointer to this
        ' form's WndProc. SendMessage returns only after WndProc has copied the text, so the
        ' memory is freed right after. This is the same route the callbacks and worker threads
        ' use.
        Dim msg As IntPtr = Marshal.StringToCoTaskMemAnsi(str)
        SendMessage(h_main, WM_log, msg, 0)
        Marshal.FreeCoTaskMem(msg)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   put_txtLog() - Log出力(実際にログ出力をする）
    ' 
    '   Logがある最大行数(MAX_LOG_LINE=3000)をこえる場合、
    '   最初の行から一定行数(LOG_MARGINE=500)を削除する。
    '----------------------------------------------------------------------------------------------------
    Public Sub put_txtLog(ByVal str As String)
        Dim i As Integer

        ' Each stored line carries its own CR/LF, so a rebuild can append the stored strings
        ' unchanged.
        str += vbCrLf

        txtLog.AppendText(str)             ' txtbox
        log_count += 1                       ' Logカウンタを1増やして、

        '-------------------------------------------------
        '  Log が最大行数を超えている場合は、
        '　最初の行から LOG_MARGINE行を削除する。
        '-------------------------------------------------
        LogList.Items.Add(str)
        ' LogList is checked after each add. At 3001 lines, the loop below drops the 500 oldest,
        ' leaving 2501.
        If LogList.Items.Count > MAX_LOG_LINE Then
            '-- Log List control 
            For i = 0 To LOG_MARGINE - 1
                ' Removing index 0 repeatedly drops the oldest lines first.
                LogList.Items.RemoveAt(0)
            Next

            '-- Redraw. Log Text box 
            txtLog.Clear()
            ' txtLog is hidden while it is refilled from LogList, and shown again once the refill
            ' is complete.
            txtLog.Visible = False
            For i = 0 To LogList.Items.Count - 1
                txtLog.AppendText(LogList.Items(i).ToString())
            Next
            txtLog.Visible = True
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   Log erase
    '----------------------------------------------------------------------------------------------------
    Private Sub btnErase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnErase.Click
        ' The log is cleared in both the text box and the line store.
        InitLog()
    End Sub


    '----------------------------------------------------------------------------------------------------
    '　メッセージを受け取る関数
    '    Log, CommLampのメッセージを受け取る処理
    '---------------------------------------------------------------------------------------------------- 
    <System.Runtime.InteropServices.DllImport("USER32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
               ByVal msg As Integer, ByVal wp As Integer, ByVal lp As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' The four SendMessage overloads accept Integer or IntPtr for wParam and lParam. Log messages
    ''' use the IntPtr wParam form to carry the string pointer; WM_comm is sent with two Integers.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("USER32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
               ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As Integer) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("USER32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
               ByVal msg As Integer, ByVal wp As Integer, ByVal lp As IntPtr) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("USER32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
               ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' WndProc runs on the form's thread. For WM_log, it copies the ANSI string at WParam into a
    ''' .NET string while the sender is still blocked in SendMessage, then appends it to the log.
    ''' WM_comm turns the comm lamp lime.
    ''' </summary>
    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_log
                put_txtLog(Marshal.PtrToStringAnsi(m.WParam))
            Case WM_comm
                lampComm.BackColor = Color.Lime
        End Select

        ' Every message, the two private ones included, is also passed on to the base WndProc.
        MyBase.WndProc(m)
   
    End Sub

    ''' <summary>
    ''' The host name and its IP addresses are logged. If there is at least one address, the log
    ''' monitor is started with the first address as its argument, unless a process with the same
    ''' base name is already running.
    ''' </summary>
    Private Sub ｂｔｎLogMon2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ｂｔｎLogMon2.Click
        Dim i As Integer
        Dim netwk As class_Network = New class_Network

        OutLog(" My Host Name = " + netwk.host_name)
        OutLog(" IP count     = " + netwk.ip_count.ToString())
        For i = 0 To netwk.ip_count - 1
            OutLog("    ip = " + netwk.ip_list(i))
        Next


        If netwk.ip_count > 0 Then

            ' Process names have no extension, so the path is reduced to its base name:
            ' "..\logmon2\logmon2.exe" becomes "logmon2".
            If System.Diagnostics.Process.GetProcessesByName( _
                                System.IO.Path.GetFileNameWithoutExtension( _
                                System.IO.Path.GetFileName(LogMonEXE))).Length = 0 Then
                ' The relative path is resolved against the current working directory.
                System.Diagnostics.Process.Start(LogMonEXE, netwk.ip_list(0))
                OutLog(" ! logmon2.exeを起動しました。")
            Else
                OutLog(" ! logmon2.exe は既に動作中です。")
            End If
        Else
            OutLog(" ! LogMon2.exeを起動できませんでした。")
        End If

    End Sub

    '////////////////////////////////////////////////////////////////////////////////////////////////////
    '   btnEnable, btnCancelEnable, btnDisable　の制御
    '////////////////////////////////////////////////////////////////////////////////////////////////////
    '----------------------------------------------------------------------------------------------------
    '   set_btnEnableState() - btnEnable, btnCancel, btnDisableのEnable状態を制御する関数
    '----------------------------------------------------------------------------------------------------
    Private Shared state_btnEnable As Boolean = False
    ''' <summary>
    ''' These three Shared flags hold the intended states of btnEnable, btnCancelEnable and
    ''' btnDisable. They are kept apart from the controls so that the Shared callbacks can set them.
    ''' </summary>
    Private Shared state_btnCancel As Boolean = False
    Private Shared state_btnDisable As Boolean = False

    ''' <summary>
    ''' set_btnEnableState only records the three flags and never touches a control. The buttons
    ''' change when btnEnableControl runs, either from a handler or from the timer.
    ''' </summary>
    Private Shared Sub set_btnEnableState(ByVal fe As Boolean, _
                                          ByVal fc As Boolean, _
                                          ByVal fd As Boolean)
        state_btnEnable = fe
        state_btnCancel = fc
        state_btnDisable = fd
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnEnableControl() - state_...の値にしたがって、Enableを制御
    '----------------------------------------------------------------------------------------------------
    Private Sub btnEnableControl()
        ' btnEnableControl copies the three flags onto the buttons and must run on the form's
        ' thread.
        btnEnable.Enabled = state_btnEnable
        btnCancelEnable.Enabled = state_btnCancel
        btnDisable.Enabled = state_btnDisable
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnEnable_Click() - Enableするためのボタン
    '----------------------------------------------------------------------------------------------------
    Private Sub btnEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnable.Click
        ' A fresh Enable request uses the same Shared callback and argument as start_engine.
        eng_class.enable(cback_enable, 111)
        ' While the request is pending, Cancel and Disable are offered; the change appears at the
        ' next timer tick.
        set_btnEnableState(False, True, True)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnCancelEnable_Click() - Enable Cancel のボタン
    '----------------------------------------------------------------------------------------------------
    Private Sub btnCancelEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEnable.Click
        ' After a cancel, only Enable is offered again.
        eng_class.cancel()
        set_btnEnableState(True, False, False)
    End Sub

    '----------------------------------------------------------------------------------------------------
    '   btnDisable_Click() - Disableを行う。
    '----------------------------------------------------------------------------------------------------
    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        Dim ei As Integer

        ' disable takes 100, the Shared cback_disable and 0. Its return code is logged whatever
        ' its value.
        ei = eng_class.disable(100, cback_disable, 0)
        OutLog(" disable() ei=" + ei.ToString() + vbLf)

        ' A return of 0 immediately offers Enable again and turns the comm lamp gray.
        ' callback_disable sets the same flags on a successful end.
        If ei = 0 Then
            set_btnEnableState(True, False, False)
            lampComm.BackColor = Color.DarkGray
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    '   callback_disable() -
    '----------------------------------------------------------------------------------------------------
    Private Shared cback_disable As New DshCallback.callback_disable(AddressOf callback_disable)

    ''' <summary>
    ''' callback_disable logs through fm.OutLog, which uses the same SendMessage route. Only an
    ''' end_status of 0 changes the button flags; the empty branch means a failure is only logged.
    ''' </summary>
    Private Shared Function callback_disable(ByVal end_status As Integer, _
                                            ByVal upara As UInt32) As Integer
        fm.OutLog("  ! disable callback() end_status = " + end_status.ToString() + vbLf)

        If (end_status <> 0) Then
        Else
            set_btnEnableState(True, False, False)
        End If

        Return 0
    End Function

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '   btnS1F1Option_Click() -  S1F1_OPTIONの設定を行う関数
    '/////////////////////////////////////////////////////////////////////////////////////////////////
    <DllImport("dsheng4.dll", EntryPoint:="_EngSetS1F1_OPTION@4", CharSet:=CharSet.Ansi)> _
    Public Shared Sub EngSetS1F1_OPTION(ByVal flag As Integer)
    End Sub

    Private Sub btnS1F1Option_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS1F1Option.Click
        EngSetS1F1_OPTION(1)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '   btnRefresh_Click() - 情報再読込を行う。
    '/////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' The selected value is read, the thread sleeps T_DELAY ms, the wrapper is refreshed, and
        ' the value is read again. The log then shows whether refresh picked up a change. The
        ' sleep runs on the form's thread.
        Dim str As String = ""
        Dim index As Integer = cbV.SelectedIndex
        Dim id As UInt32 = 0
        Dim sel As Integer = cbVSel.SelectedIndex
        ' get_vid_name turns the cbVSel kind and cbV position into the ID, as in the other value
        ' handlers.
        Dim name As String = get_vid_name(sel, index, id)

        Select Case sel
            Case X_EC
                Dim ec_class As DshEC = New DshEC(id)
                str = DshLib.ptr_to_string(ec_class.value, ec_class.format)
                fm.OutLog("value now   = " + str)

                Threading.Thread.Sleep(T_DELAY)
                ' refresh runs between the two reads, so the "after" line shows the value fetched
                ' after the wait.
                ec_class.refresh()
                str = DshLib.ptr_to_string(ec_class.value, ec_class.format)
                fm.OutLog("value after = " + str)

                ec_class.Dispose()


            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)
                str = DshLib.ptr_to_string(sv_class.value, sv_class.format)
                fm.OutLog("value now   = " + str)

                Threading.Thread.Sleep(T_DELAY)

                sv_class.refresh()
                str = DshLib.ptr_to_string(sv_class.value, sv_class.format)
                fm.OutLog("value after = " + str)

                sv_class.Dispose()

            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)
                str = DshLib.ptr_to_string(dv_class.value, dv_class.format)
                fm.OutLog("value now   = " + str)

                Threading.Thread.Sleep(T_DELAY)

                dv_class.refresh()
                str = DshLib.ptr_to_string(dv_class.value, dv_class.format)
                fm.OutLog("value after = " + str)

                dv_class.Dispose()

            Case X_V
                Dim v_class As DshV = New DshV(id)
                str = DshLib.ptr_to_string(v_class.value, v_class.format)
                fm.OutLog("value now   = " + str)

                Threading.Thread.Sleep(T_DELAY)

                v_class.refresh()
                str = DshLib.ptr_to_string(v_class.value, v_class.format)
                fm.OutLog("value after = " + str)

                v_class.Dispose()

        End Select


    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '   btnGetIntPtr_Click()  - Get_value()の結果、Err=0の場合、intPtr()で表示する。
    '/////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub btnGetIntPtr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetIntPtr.Click
        ' The selected value is read into a 1024-byte unmanaged buffer through the pointer form of
        ' get_value. Any non-negative result is shown by format.
        Dim index As Integer = cbV.SelectedIndex
        Dim id As UInt32 = 0
        Dim sel As Integer = cbVSel.SelectedIndex
        Dim name As String = get_vid_name(sel, index, id)
        Dim ei As Integer = 0

        ' The buffer is allocated once for whichever kind is selected, and freed at the end of the
        ' handler.
        Dim ptr As IntPtr = Marshal.AllocCoTaskMem(1024)

        Select Case sel
            Case X_EC
                Dim ec_class As DshEC = New DshEC(id)
                ' The same check is repeated for each kind: a negative result skips the display.
                ei = ec_class.get_value(ptr)

                If ei >= 0 Then
                    disp_ptr_value(ec_class.format, ptr, "EC value")
                End If

            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)
                ei = sv_class.get_value(ptr)

                If ei >= 0 Then
                    disp_ptr_value(sv_class.format, ptr, "SV value")
                End If

            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)
                ei = dv_class.get_value(ptr)

                If ei >= 0 Then
                    disp_ptr_value(dv_class.format, ptr, "DV value")
                End If

            Case X_V
                Dim v_class As DshV = New DshV(id)
                ei = v_class.get_value(ptr)

                If ei >= 0 Then
                    disp_ptr_value(v_class.format, ptr, "V  value")
                End If
        End Select


        ' The buffer is freed on every path, including when no case matched.
        Marshal.FreeCoTaskMem(ptr)

    End Sub

    ''' <summary>
    ''' disp_ptr_value turns a value buffer into text by its format and logs it with the given
    ''' title.
    ''' </summary>
    Private Sub disp_ptr_value(ByVal format As Integer, ByVal ptr As IntPtr, ByVal title As String)
        Dim str As String = ""

        Select Case format
            ' Format A is read straight as a null-terminated ANSI string. Every other format is
            ' turned into text by ptr_to_string.
            Case DV.A                     ' CHARSTR
                ' PtrToStringAnsi reads bytes up to the first zero byte.
                str = Marshal.PtrToStringAnsi(ptr)
            Case Else
                str = DshLib.ptr_to_string(ptr, format)
        End Select

        fm.OutLog(title + " = " + str)
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////
    '   btnGetVal_Click()  - V類のValueを取得するバージョン
    '/////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub btnGetVal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetVal.Click
        ' The selected value is read twice, T_DELAY apart, through the typed get_value overloads.
        ' The local variable's type chooses the overload, so each format needs a matching variable
        ' below. A format with no case here logs nothing.
        Dim str As String = ""
        Dim index As Integer = cbV.SelectedIndex
        Dim id As UInt32 = 0
        Dim sel As Integer = cbVSel.SelectedIndex
        Dim name As String = get_vid_name(sel, index, id)
        Dim ei As Integer = 0

        '--------------------------------------------------------
        '   V[] 値を受け取る変数定義
        '--------------------------------------------------------
        Dim v_a As Byte = 0
        ' One local per format; each is passed to get_value, which fills it in place.
        Dim v_i1 As SByte = 0
        Dim v_u2 As UInt16 = 0
        Dim v_i2 As Short = 0
        Dim v_u4 As UInt32 = 0
        Dim v_i4 As Integer = 0
        Dim v_u8 As UInt64 = 0
        Dim v_i8 As Long = 0
        Dim v_f4 As Single = 0
        Dim v_f8 As Double = 0
        ' v_boolean is set to False just before each use, so a previous read cannot show through.
        Dim v_boolean As Boolean

        Select Case sel
            Case X_EC
                Dim ec_class As DshEC = New DshEC(id)
                ' Format values 8 and 0 are handled together with U1 and I4, as the labels on
                ' those cases show.
                Select Case ec_class.format
                    Case DV.A                 ' CHARSTR
                        ' The first read is logged as "now". The second read happens only after a
                        ' successful first read and the wait.
                        ei = ec_class.get_value(str)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + str)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(str)
                            fm.OutLog("value after  = " + str)
                        End If
                    Case DV.U1, 8              ' U1, BINARY
                        ei = ec_class.get_value(v_a)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_a.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_a)
                            fm.OutLog("value after  = " + v_a.ToString)
                        End If
                    Case DV.I1                 ' I1
                        ei = ec_class.get_value(v_i1)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i1.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_i1)
                            fm.OutLog("value after  = " + v_i1.ToString)
                        End If
                    Case DV.U2                 ' U2
                        ei = ec_class.get_value(v_u2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_u2)
                            fm.OutLog("value after  = " + v_u2.ToString)
                        End If
                    Case DV.I2                 ' I2
                        ei = ec_class.get_value(v_i2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_i2)
                            fm.OutLog("value after  = " + v_i2.ToString)
                        End If
                    Case DV.U4                 ' U4
                        ei = ec_class.get_value(v_u4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_u4)
                            fm.OutLog("value after  = " + v_u4.ToString)
                        End If
                    Case DV.I4, 0              ' I4, INTEGER
                        ei = ec_class.get_value(v_i4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_i4)
                            fm.OutLog("value after  = " + v_i4.ToString)
                        End If
                    Case DV.U8                 ' U8
                        ei = ec_class.get_value(v_u8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_u8)
                            fm.OutLog("value after  = " + v_u8.ToString)
                        End If
                    Case DV.I8                 ' I8
                        ei = ec_class.get_value(v_i8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_i8)
                            fm.OutLog("value after  = " + v_i8.ToString)
                        End If
                    Case DV.F4                 ' F4
                        ei = ec_class.get_value(v_f4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_f4)
                            fm.OutLog("value after  = " + v_f4.ToString)
                        End If
                    Case DV.F8                 ' F8
                        ei = ec_class.get_value(v_f8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_f8)
                            fm.OutLog("value after  = " + v_f8.ToString)
                        End If
                    Case DV.BO                  ' BOOLEAN
                        v_boolean = False
                        ei = ec_class.get_value(v_boolean)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_boolean.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = ec_class.get_value(v_boolean)
                            fm.OutLog("value after  = " + v_boolean.ToString)
                        End If

                End Select
                ' The EC wrapper is disposed after whichever format branch ran.
                ec_class.Dispose()

            Case X_SV
                Dim sv_class As DshSV = New DshSV(id)

                ' The SV branch repeats the EC pattern format for format.
                Select Case sv_class.format
                    Case DV.A                 ' CHARSTR
                        ei = sv_class.get_value(str)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + str)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(str)
                            fm.OutLog("value after  = " + str)

                            ' For a CHARSTR SV, the value property is also read as an ANSI string
                            ' and logged as "value prop", next to the get_value result.
                            str = Marshal.PtrToStringAnsi(sv_class.value)
                            fm.OutLog("value prop   = " + str)

                        End If
                    Case DV.U1, 8              ' U1, BINARY
                        ei = sv_class.get_value(v_a)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_a.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_a)
                            fm.OutLog("value after  = " + v_a.ToString)
                        End If
                    Case DV.I1                 ' I1
                        ei = sv_class.get_value(v_i1)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i1.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_i1)
                            fm.OutLog("value after  = " + v_i1.ToString)
                        End If
                    Case DV.U2                 ' U2
                        ei = sv_class.get_value(v_u2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_u2)
                            fm.OutLog("value after  = " + v_u2.ToString)
                        End If
                    Case DV.I2                 ' I2
                        ei = sv_class.get_value(v_i2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_i2)
                            fm.OutLog("value after  = " + v_i2.ToString)
                        End If
                    Case DV.U4                 ' U4
                        ei = sv_class.get_value(v_u4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_u4)
                            fm.OutLog("value after  = " + v_u4.ToString)
                        End If
                    Case DV.I4, 0              ' I4, INTEGER
                        ei = sv_class.get_value(v_i4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_i4)
                            fm.OutLog("value after  = " + v_i4.ToString)
                        End If
                    Case DV.U8                 ' U8
                        ei = sv_class.get_value(v_u8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_u8)
                            fm.OutLog("value after  = " + v_u8.ToString)
                        End If
                    Case DV.I8                 ' I8
                        ei = sv_class.get_value(v_i8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_i8)
                            fm.OutLog("value after  = " + v_i8.ToString)
                        End If
                    Case DV.F4                 ' F4
                        ei = sv_class.get_value(v_f4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_f4)
                            fm.OutLog("value after  = " + v_f4.ToString)
                        End If
                    Case DV.F8                 ' F8
                        ei = sv_class.get_value(v_f8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_f8)
                            fm.OutLog("value after  = " + v_f8.ToString)
                        End If
                    Case DV.BO                  ' BOOLEAN
                        ' This SV branch uses its own Boolean local instead of v_boolean, again
                        ' starting at False.
                        Dim v_bl As Boolean = False
                        ei = sv_class.get_value(v_bl)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_bl.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = sv_class.get_value(v_bl)
                            fm.OutLog("value after  = " + v_bl.ToString)
                        End If

                End Select
                ' The SV wrapper is disposed after whichever format branch ran.
                sv_class.Dispose()

            Case X_DV
                Dim dv_class As DshDV = New DshDV(id)

                ' The DV branch repeats the same per-format double read.
                Select Case dv_class.format
                    Case DV.A                 ' CHARSTR
                        ei = dv_class.get_value(str)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + str)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(str)
                            fm.OutLog("value after  = " + str)
                        End If
                    Case DV.U1, 8              ' U1, BINARY
                        ei = dv_class.get_value(v_a)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_a.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_a)
                            fm.OutLog("value after  = " + v_a.ToString)
                        End If
                    Case DV.I1                 ' I1
                        ei = dv_class.get_value(v_i1)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i1.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_i1)
                            fm.OutLog("value after  = " + v_i1.ToString)
                        End If
                    Case DV.U2                 ' U2
                        ei = dv_class.get_value(v_u2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_u2)
                            fm.OutLog("value after  = " + v_u2.ToString)
                        End If
                    Case DV.I2                 ' I2
                        ei = dv_class.get_value(v_i2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_i2)
                            fm.OutLog("value after  = " + v_i2.ToString)
                        End If
                    Case DV.U4                 ' U4
                        ei = dv_class.get_value(v_u4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_u4)
                            fm.OutLog("value after  = " + v_u4.ToString)
                        End If
                    Case DV.I4, 0              ' I4, INTEGER
                        ei = dv_class.get_value(v_i4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_i4)
                            fm.OutLog("value after  = " + v_i4.ToString)
                        End If
                    Case DV.U8                 ' U8
                        ei = dv_class.get_value(v_u8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_u8)
                            fm.OutLog("value after  = " + v_u8.ToString)
                        End If
                    Case DV.I8                 ' I8
                        ei = dv_class.get_value(v_i8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_i8)
                            fm.OutLog("value after  = " + v_i8.ToString)
                        End If
                    Case DV.F4                 ' F4
                        ei = dv_class.get_value(v_f4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_f4)
                            fm.OutLog("value after  = " + v_f4.ToString)
                        End If
                    Case DV.F8                 ' F8
                        ei = dv_class.get_value(v_f8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_f8)
                            fm.OutLog("value after  = " + v_f8.ToString)
                        End If
                    Case DV.BO                  ' BOOLEAN
                        v_boolean = False
                        ei = dv_class.get_value(v_boolean)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_boolean.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = dv_class.get_value(v_boolean)
                            fm.OutLog("value after  = " + v_boolean.ToString)
                        End If
                End Select
                ' The DV wrapper is disposed after whichever format branch ran.
                dv_class.Dispose()

            Case X_V
                Dim v_class As DshV = New DshV(id)

                ' The V branch repeats the same per-format double read.
                Select Case v_class.format
                    Case DV.A                 ' CHARSTR
                        ei = v_class.get_value(str)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + str)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(str)
                            fm.OutLog("value after  = " + str)
                        End If
                    Case DV.U1, 8              ' U1, BINARY
                        ei = v_class.get_value(v_a)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_a.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_a)
                            fm.OutLog("value after  = " + v_a.ToString)
                        End If
                    Case DV.I1                 ' I1
                        ei = v_class.get_value(v_i1)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i1.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_i1)
                            fm.OutLog("value after  = " + v_i1.ToString)
                        End If
                    Case DV.U2                 ' U2
                        ei = v_class.get_value(v_u2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_u2)
                            fm.OutLog("value after  = " + v_u2.ToString)
                        End If
                    Case DV.I2                 ' I2
                        ei = v_class.get_value(v_i2)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i2.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_i2)
                            fm.OutLog("value after  = " + v_i2.ToString)
                        End If
                    Case DV.U4                 ' U4
                        ei = v_class.get_value(v_u4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_u4)
                            fm.OutLog("value after  = " + v_u4.ToString)
                        End If
                    Case DV.I4, 0              ' I4, INTEGER
                        ei = v_class.get_value(v_i4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_i4)
                            fm.OutLog("value after  = " + v_i4.ToString)
                        End If
                    Case DV.U8                 ' U8
                        ei = v_class.get_value(v_u8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_u8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_u8)
                            fm.OutLog("value after  = " + v_u8.ToString)
                        End If
                    Case DV.I8                 ' I8
                        ei = v_class.get_value(v_i8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_i8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_i8)
                            fm.OutLog("value after  = " + v_i8.ToString)
                        End If
                    Case DV.F4                 ' F4
                        ei = v_class.get_value(v_f4)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f4.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_f4)
                            fm.OutLog("value after  = " + v_f4.ToString)
                        End If
                    Case DV.F8                 ' F8
                        ei = v_class.get_value(v_f8)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_f8.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_f8)
                            fm.OutLog("value after  = " + v_f8.ToString)
                        End If
                    Case DV.BO                  ' BOOLEAN
                        v_boolean = False
                        ei = v_class.get_value(v_boolean)
                        If ei >= 0 Then
                            fm.OutLog("value now    = " + v_boolean.ToString)
                            Threading.Thread.Sleep(T_DELAY)
                            ei = v_class.get_value(v_boolean)
                            fm.OutLog("value after  = " + v_boolean.ToString)
                        End If
                End Select
                ' The V wrapper is disposed after whichever format branch ran.
                v_class.Dispose()

        End Select

    End Sub

    ''' <summary>
    ''' The steps match cbVSel_Click, so one user action can refill cbV and read the value twice.
    ''' Like that handler, it does nothing until the engine is active.
    ''' </summary>
    Private Sub cbVSel_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVSel.SelectedValueChanged
        If eng_active = False Then Return

        ' cbV is refilled for the new kind before the read, so the value comes from the new list's
        ' first entry.
        setup_cbV()

        ' sel_flag 1 keeps this read out of the log.
        Dim str As String = get_v_value(cbVSel.SelectedIndex, 0, 1)
        txtVVal.Text = str
    End Sub

End Class

End Namespace
