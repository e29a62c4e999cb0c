Imports DshEngClass

Namespace PrinoRix
    Class disp_ce_info
        Private Shared Sub OutLog(ByVal str As String)
            formMain.fm.OutLog(str + vbLf)
        End Sub

        ''' <summary>
        ''' Logs the CE's linked reports and their values, one line at a time.
        ''' </summary>
        Public Shared Sub disp_DshCeContent(ByRef info As DshCeContent)
            Dim i, j, itmp As Integer

            OutLog("----- DshCeContent Class Information -----")
            Dim ce As DshCE = New DshCE(info.ceid)    ' to get name
            OutLog("  ceid      = " + info.ceid.ToString() + "  " + ce.name)
            i = info.count
            OutLog("  rp count  = " + i.ToString())
            For j = 0 To i - 1
                Dim rp As DshReport = New DshReport(info.rp_list(j).rpid)
                OutLog("  " + j.ToString() + ". rpid = " + info.rp_list(j).rpid.ToString() + "  " + rp.name)
                itmp = info.rp_list(j).count
                OutLog("     v_count = " + itmp.ToString())
                For k As Integer = 0 To itmp - 1
                    Dim v_val As DshV_Value = info.rp_list(j).v_list(k)
                    disp_DshV_Value(v_val, k)
                Next
                rp.Dispose()
            Next
            ce.Dispose()
        End Sub

        ''' <summary>
        ''' lvl is the nesting depth; each level adds four spaces of indent.
        ''' </summary>
        Public Shared Sub disp_DshV_Value(ByRef info As DshV_Value, ByVal i As Integer, Optional ByVal lvl As Integer = 0)
            Dim v As DshV = New DshV(info.vid)    ' to get name
            Dim tmp_disp As String = ""
            For q As Integer = 0 To lvl - 1
                tmp_disp = "    " + tmp_disp
            Next
            OutLog(tmp_disp + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + v.name)
            OutLog(tmp_disp + "       format = " + info.format.ToString())
            OutLog(tmp_disp + "       size   = " + info.size.ToString())
            If info.format = 0 Then     ' list type
                For k As Integer = 0 To info.count - 1
                    disp_DshV_Value(info.v_L_list.list(k), k, lvl + 1)
                Next
            Else
                OutLog(tmp_disp + "       v value= " + DshLib.DshPtrToFmtDataString(info.value, info.format, info.size))
            End If
            v.Dispose()
        End Sub
    End Class
End Namespace
