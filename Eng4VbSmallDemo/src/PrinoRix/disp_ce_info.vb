Imports DshEngClass

Namespace PrinoRix
    Class disp_ce_info
        ''' <summary>
        ''' Every line goes through the main window's log with a line feed appended, so callers pass
        ''' text without one.
        ''' </summary>
        Private Shared Sub OutLog(ByVal str As String)
            formMain.fm.OutLog(str + vbLf)
        End Sub

        ''' <summary>
        ''' Logs the CE's linked reports and their values, one line at a time.
        ''' </summary>
        Public Shared Sub disp_DshCeContent(ByRef info As DshCeContent)
            Dim rp_count, j, v_count As Integer

            OutLog("----- DshCeContent Class Information -----")
            ' The DshCE is built from the ID only to read its name for the log line, and it is
            ' disposed after all reports are logged.
            Dim ce As DshCE = New DshCE(info.ceid)    ' to get name
            OutLog("  ceid      = " + info.ceid.ToString() + "  " + ce.name)
            rp_count = info.count
            OutLog("  rp count  = " + rp_count.ToString())
            For j = 0 To rp_count - 1
                ' Each report gets its own DshReport just to supply the name; it is disposed once
                ' that report's values are logged.
                Dim rp As DshReport = New DshReport(info.rp_list(j).rpid)
                OutLog("  " + j.ToString() + ". rpid = " + info.rp_list(j).rpid.ToString() + "  " + rp.name)
                v_count = info.rp_list(j).count
                OutLog("     v_count = " + v_count.ToString())
                For k As Integer = 0 To v_count - 1
                    Dim v_val As DshV_Value = info.rp_list(j).v_list(k)
                    ' k is the value's position within this report and is printed as its index.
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
            Dim indent As String = ""
            ' Each level prepends four spaces, so lvl 2 gives eight spaces in front of the normal
            ' four-space margin.
            For q As Integer = 0 To lvl - 1
                indent = "    " + indent
            Next
            OutLog(indent + "    " + i.ToString() + ". vid =" + info.vid.ToString() + "  " + v.name)
            OutLog(indent + "       format = " + info.format.ToString())
            OutLog(indent + "       size   = " + info.size.ToString())
            ' A list value has no data of its own: its count members in v_L_list are logged
            ' recursively one level deeper, while any other format is turned to text from its
            ' pointer, format and size.
            If info.format = HSMS.SECS2_FMT_LIST Then
                For k As Integer = 0 To info.count - 1
                    disp_DshV_Value(info.v_L_list.list(k), k, lvl + 1)
                Next
            Else
                OutLog(indent + "       v value= " + DshLib.DshPtrToFmtDataString(info.value, info.format, info.size))
            End If
            v.Dispose()
        End Sub
    End Class
End Namespace
