Imports Eng4VbSmallDemo.PrinoRix
Imports DshEngClass

Public Class EventAlarmTests

    ''' <summary>
    ''' Selects the CE entry whose text equals name; IndexOf gives -1 for an unknown name, which
    ''' leaves nothing selected.
    ''' </summary>
    Private Shared Sub ChooseCe(ByVal rig As Rig, ByVal name As String)
        rig.Combo("cbCE").SelectedIndex = rig.Combo("cbCE").Items.IndexOf(name)
    End Sub

    <Fact>
    Public Sub CeListAndLinkContent()
        Using rig As New Rig()
            rig.Click("btnCEList")
            ' The CE list starts with CE 2, Communicating, at index 0.
            rig.WaitLog(" === CE ID & Name list ===" + vbLf + "     0. =     2 Communicating")
            ChooseCe(rig, "ControlState")
            rig.Click("btnLink")
            rig.WaitLog("  get_content() ei=0")
            ' ControlState (CE 100) links one report, also ID 100, holding one value.
            rig.WaitLog("  ceid      = 100  ControlState" + vbLf + "  rp count  = 1" + vbLf + "  0. rpid = 100  ControlState" + vbLf + "     v_count = 1")
            rig.WaitLog("    0. vid =8194  ControlState" + vbLf + "       format = 41" + vbLf + "       size   = 1" + vbLf + "       v value= 1")
        End Using
    End Sub

    <Fact>
    Public Sub S6F11CarriesTheReportsCurrentValuesInBothModes()
        Using rig As New Rig()
            ' The first S6F11 the host receives is the one sent when communication comes up, so it
            ' is consumed here before the test's own send is awaited.
            rig.HostWaitFor("S6F11")     ' the communicating event
            ChooseCe(rig, "ControlState")
            ' Mode 0 sends and logs end_status later from a callback; mode 1 uses send_wait and
            ' logs its ei once the send is done.
            rig.Combo("cbSendMode").SelectedIndex = 0
            rig.Click("btnS6F11")
            rig.WaitLog("  send_s6f11() ceid  = 100  ControlState" + vbLf + "    ei = 0")
            ' \d+ matches the data ID, which is not fixed; the report carries ControlState's
            ' current value, 1.
            Assert.Matches("^S6F11 W <L <U4 \d+> <U4 100> <L <L <U4 100> <L <U1 1>>>>>$", rig.HostWaitFor("S6F11"))
            rig.WaitLog("  ! S6F11 send Callback() end_status = 0")

            ' ControlState is set to 2 through the SV kind (index 1) before the second send, so
            ' that report must carry 2.
            rig.Combo("cbVSel").SelectedIndex = 1
            rig.ChooseId(1, "ControlState")
            rig.Ctl("txtVVal").Text = "2"
            rig.Click("btnVSet")
            rig.Combo("cbSendMode").SelectedIndex = 1
            rig.Click("btnS6F11")
            Assert.EndsWith("<L <L <U4 100> <L <U1 2>>>>>", rig.HostWaitFor("S6F11"))
            rig.WaitLog("  S6F11 send_wait() ceid =100  ControlState" + vbLf + "    ei = 0")
        End Using
    End Sub

    <Fact>
    Public Sub S6F11BeforeCommunicationIsRefused()
        Using rig As New Rig()
            ' With communication disabled, both send modes give ei -3; the selection left at the
            ' first entry sends CE 2.
            rig.Click("btnDisable")
            rig.WaitLog("disable callback() end_status = 0")
            rig.Combo("cbSendMode").SelectedIndex = 0
            rig.Click("btnS6F11")
            rig.WaitLog("    ei = -3")
            rig.Combo("cbSendMode").SelectedIndex = 1
            rig.Click("btnS6F11")
            rig.WaitLog("  S6F11 send_wait() ceid =2  Communicating" + vbLf + "    ei = -3")
        End Using
    End Sub

    <Fact>
    Public Sub HostAnswerOtherThanZeroReachesTheCallback()
        Using rig As New Rig()
            ' The host answers S6F11 with ack byte 3 instead of 0, and the callback reports that
            ' as its end_status.
            rig.Host.SetReply("S6F11", "<B 3>")
            rig.Click("btnS6F11")
            rig.WaitLog("  ! S6F11 send Callback() end_status = 3")
        End Using
    End Sub

    <Fact>
    Public Sub AlarmListAndS5F1InBothModes()
        Using rig As New Rig()
            rig.Click("btnALList")
            rig.WaitLog(" === AL ID & Name list ===" + vbLf + "     0. =     1 AlarmTempOver" + vbLf + "     1. =   101 AlarmPressure_1_Low")
            rig.Combo("cbAL").SelectedIndex = 1
            rig.Combo("cbSendMode").SelectedIndex = 0
            rig.Click("btnS5F1")
            ' The host receives the alarm code byte, ALID and text of the chosen alarm; alarm 101
            ' and alarm 1 give different code bytes, as the expected messages show.
            Assert.Equal("S5F1 W <L <B 0x83> <U4 101> <A ""Pressure 1 low"">>", rig.HostWaitFor("S5F1"))
            rig.WaitLog("  send_s5f1() alid  = 101  AlarmPressure_1_Low" + vbLf + "    ei = 0")
            rig.WaitLog("  ! S5F1 send Callback() end_status = 0")

            rig.Combo("cbAL").SelectedIndex = 0
            rig.Combo("cbSendMode").SelectedIndex = 1
            rig.Click("btnS5F1")
            Assert.Equal("S5F1 W <L <B 0x84> <U4 1> <A ""Temperature over"">>", rig.HostWaitFor("S5F1"))
            rig.WaitLog("  S5F1 send_wait() alid =1  AlarmTempOver" + vbLf + "    ei = 0")
        End Using
    End Sub
End Class
