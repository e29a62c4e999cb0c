Imports Eng4VbSmallDemo.PrinoRix

Public Class MainWindowTests

    <Fact>
    Public Sub StartLightsBothLampsAndStopResetsTheControls()
        Using rig As New Rig()
            ' The Rig only waits for the communication lamp, so the HSMS lamp is awaited
            ' separately.
            rig.WaitUntil(Function() rig.Ctl("lampHSMS").BackColor = Color.Lime, "HSMS lamp")
            rig.WaitLog("* engine start OK")
            rig.WaitLog("enable callback() end_status = 0")
            ' The host must have received the establish-communication request S1F13.
            Assert.Contains("S1F13 W", rig.HostLog.ToString())
            ' The reserved communicating event (CE 2) reports the communication state SV.
            Assert.Matches("^S6F11 W <L <U4 \d+> <U4 2> <L <L <U4 10> <L <U1 2>>>>>$", rig.HostWaitFor("S6F11"))
            ' grpV is enabled while the engine runs; the asserts after Stop show it and the send
            ' groups disabled again.
            Assert.True(rig.Ctl("grpV").Enabled)

            rig.Click("btnStop")
            ' The stop line marks Stop as done; the communication lamp is checked at once, while
            ' the HSMS lamp is polled because it is not required to change by then.
            rig.WaitLog("---- 停止しました。")
            Assert.True(rig.Ctl("btnStart").Enabled)
            Assert.False(rig.Ctl("btnStop").Enabled)
            Assert.False(rig.Ctl("grpV").Enabled)
            Assert.False(rig.Ctl("grpS6F11").Enabled)
            Assert.False(rig.Ctl("grpS5F1").Enabled)
            Assert.Equal(Color.DarkGray, rig.Ctl("lampComm").BackColor)
            rig.WaitUntil(Function() rig.Ctl("lampHSMS").BackColor = Color.DarkGray, "HSMS lamp off")
        End Using
    End Sub

    <Fact>
    Public Sub DisableEnableAndCancelRunWithTheirCallbacks()
        Using rig As New Rig()
            ' Each click first waits for its button to be enabled, since enabling follows the
            ' engine's callbacks rather than the click before.
            rig.WaitUntil(Function() rig.Ctl("btnDisable").Enabled, "Disable offered")
            rig.Click("btnDisable")
            rig.WaitLog(" disable() ei=0")
            rig.WaitLog("disable callback() end_status = 0")
            Assert.Equal(Color.DarkGray, rig.Ctl("lampComm").BackColor)

            rig.WaitUntil(Function() rig.Ctl("btnEnable").Enabled, "Enable offered")
            rig.Click("btnEnable")
            rig.WaitUntil(Function() rig.Ctl("lampComm").BackColor = Color.Lime, "communication again")

            ' With the host gone the enable request waits, and Cancel ends it.
            rig.WaitUntil(Function() rig.Ctl("btnDisable").Enabled, "Disable offered")
            rig.Click("btnDisable")
            ' Disable followed by stopping the host leaves no connection, so the next enable
            ' cannot complete and Cancel ends it with end_status 1.
            rig.Host.Stop()
            rig.WaitUntil(Function() rig.Ctl("lampHSMS").BackColor = Color.DarkGray, "HSMS lamp off")
            rig.WaitUntil(Function() rig.Ctl("btnEnable").Enabled, "Enable offered")
            rig.Click("btnEnable")
            rig.WaitUntil(Function() rig.Ctl("btnCancelEnable").Enabled, "Cancel offered")
            rig.Click("btnCancelEnable")
            rig.WaitLog("enable callback() end_status = 1")
            ' After the cancel, Enable is offered again and Disable is not.
            rig.WaitUntil(Function() rig.Ctl("btnEnable").Enabled AndAlso Not rig.Ctl("btnDisable").Enabled, "Enable offered after cancel")
        End Using
    End Sub

    <Fact>
    Public Sub S1F1OptionHandsHostS1F1ToTheProgram()
        Using rig As New Rig()
            ' With the option off, the program answers S1F1 itself with its model name and
            ' software revision.
            Assert.Equal("S1F2 <L <A ""DEMO01""> <A ""V01.00"">>", rig.HostSend("S1F1 W"))
            rig.Click("btnS1F1Option")
            Try
                ' The program's poll drops S1F1 without a reply, so the host's transaction times out.
                rig.Host.T3 = 2
                Assert.Equal("T3 timeout", rig.HostSend("S1F1 W"))
            Finally
                ' Resetting the option in Finally keeps a failed assert from leaving S1F1 handling
                ' changed for later tests.
                formMain.EngSetS1F1_OPTION(0)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub EraseClearsTheLog()
        Using rig As New Rig()
            Assert.NotEqual("", rig.Log)
            rig.Click("btnErase")
            Assert.Equal("", rig.Log)
        End Using
    End Sub

    <Fact>
    Public Sub LogMonitorStartsOnceWithTheFirstAddress()
        ' Rig(False) opens the window without starting the engine or the host; this test clicks
        ' only the logmon2 button.
        Using rig As New Rig(False)
            ' Any running logmon2 is killed first, so the first click has to start it and log the
            ' started message.
            For Each p As Process In Process.GetProcessesByName("logmon2")
                p.Kill()
                p.WaitForExit()
            Next
            Try
                rig.Click("ｂｔｎLogMon2")
                rig.WaitLog(" My Host Name = " + Net.Dns.GetHostName())
                rig.WaitLog(" ! logmon2.exeを起動しました。")
                rig.WaitUntil(Function() Process.GetProcessesByName("logmon2").Length > 0, "logmon2 running")
                ' A second click while logmon2 runs logs the already-running message instead of
                ' starting another.
                rig.Click("ｂｔｎLogMon2")
                rig.WaitLog(" ! logmon2.exe は既に動作中です。")
            Finally
                ' logmon2 is killed whatever the outcome, so later runs start with none running.
                For Each p As Process In Process.GetProcessesByName("logmon2")
                    p.Kill()
                Next
            End Try
        End Using
    End Sub
End Class
