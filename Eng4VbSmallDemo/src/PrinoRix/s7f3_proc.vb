' Handles S7F3 by decoding the process program into DshPP, applying it with set() and logging its
' fields. It always replies with S7F4 on the received transaction id, sending ack 0 when decode
' succeeds and 1 when it fails.
Imports DshEngClass

Namespace PrinoRix
    Public Class s7f3_proc
        Private Shared Sub OutLog(ByVal [str] As String)
            formMain.fm.OutLog([str] + vbLf)
        End Sub

        Public Shared Sub s7f3(ByVal trid As UInt32, ByRef smsg As DSHMSG)
            OutLog(" S7F3 : Process Program Received ")

            Dim pp_class As DshPP = New DshPP
            Dim ei As Integer = 0
            Dim ackc7 As Integer = 0

            ei = pp_class.decode(smsg)

            If ei = 0 Then
                ' The set() result is only logged; ackc7 stays 0 whenever decode succeeded, even
                ' if set() returns nonzero.
                ei = pp_class.[set]()

                OutLog("  pp_class.set() ei=" + ei.ToString())

                disp_DshPP(pp_class)

                ackc7 = 0
            Else
                ackc7 = 1
            End If

            Dim s7f4_resp As DshS7F4Response = New DshS7F4Response
            s7f4_resp.response(trid, ackc7)
        End Sub

        Public Shared Sub disp_DshPP(ByRef info As DshPP)
            OutLog("----- DshPP Class Infromation -----")
            OutLog("    ppid    = " + info.ppid)
            OutLog("    ppbody  = " + info.ppbody)
            OutLog("")
        End Sub

    End Class
End Namespace
