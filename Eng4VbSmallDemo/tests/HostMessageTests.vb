''' <summary>
''' Drives host primaries through the test host and checks the program's replies and log. S7F3 and
''' S10F3 are the two primaries registered by set_SECS2_msg: a well-formed one is acknowledged with
''' 0 and logged, while a malformed body is answered with 1, and for S7F3 the log shows nothing was
''' stored. A primary that is not registered, S2F41 here, gets the S2F0 abort reply and nothing
''' else.
''' </summary>
Public Class HostMessageTests

    <Fact>
    Public Sub S7F3IsStoredLoggedAndAcknowledged()
        Using rig As New Rig()
            Assert.Equal("S7F4 <B 0x00>", rig.HostSend("S7F3 W <L <A ""PP-1111""> <A ""STEP1 STEP2"">>"))
            rig.WaitLog(" S7F3 : Process Program Received ")
            rig.WaitLog("  pp_class.set() ei=0")
            rig.WaitLog("    ppid    = PP-1111" + vbLf + "    ppbody  = STEP1 STEP2")
        End Using
    End Sub

    <Fact>
    Public Sub MalformedS7F3IsAnsweredWithError()
        Using rig As New Rig()
            Assert.Equal("S7F4 <B 0x01>", rig.HostSend("S7F3 W <A ""PP-1111"">"))
            Assert.DoesNotContain("pp_class.set()", rig.Log)
        End Using
    End Sub

    <Fact>
    Public Sub S10F3TextIsLoggedAndAcknowledged()
        Using rig As New Rig()
            Assert.Equal("S10F4 <B 0x00>", rig.HostSend("S10F3 W <L <B 0x01> <A ""hello operator"">>"))
            rig.WaitLog("----- DshTermMsg Class Infromation -----" + vbLf + "    tid     = 1" + vbLf + "    message = hello operator")
        End Using
    End Sub

    <Fact>
    Public Sub MalformedS10F3TakesTheDecodeErrorPath()
        Using rig As New Rig()
            Assert.Equal("S10F4 <B 0x01>", rig.HostSend("S10F3 W <L <A ""hello"">>"))
            rig.WaitLog("  !! S10F3 decode error")
        End Using
    End Sub

    <Fact>
    Public Sub UnregisteredPrimaryIsAborted()
        Using rig As New Rig()
            Assert.Equal("S2F0", rig.HostSend("S2F41 W <L <A ""START""> <L>>"))
        End Using
    End Sub
End Class
