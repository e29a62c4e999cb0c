' Handles S10F3 by decoding it into DshTermMsg and logging its tid and text. It always answers
' with S10F4 on the same transaction id, sending ack 0 after a successful decode and 1 otherwise.
Imports DshEngClass

Namespace PrinoRix
    Public Class s10f3_proc
        Private Shared Sub OutLog(ByVal [str] As String)
            formMain.fm.OutLog([str] + vbLf)
        End Sub

        Public Shared Sub s10f3(ByVal trid As UInt32, ByRef smsg As DSHMSG)
            OutLog(" S10F3 : Terminal Message Received ")

            Dim ackc10 As Integer = 0
            Dim ret As Integer = 0

            Dim tm_class As DshTermMsg = New DshTermMsg

            ' decode returns 0 on success; any nonzero result sets ackc10 to 1.
            ret = tm_class.decode(smsg)

            If ret = 0 Then
                OutLog("----- DshTermMsg Class Infromation -----")
                OutLog("    tid     = " + tm_class.tid.ToString())
                OutLog("    message = " + tm_class.text)
                OutLog("")
            Else
                OutLog("  !! S10F3 decode error")
                ackc10 = 1
            End If

            Dim s10f4_resp As DshS10F4Response = New DshS10F4Response
            s10f4_resp.response(trid, ackc10)
        End Sub
    End Class
End Namespace
