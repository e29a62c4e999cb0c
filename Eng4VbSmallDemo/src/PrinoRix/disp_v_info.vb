' Writes readable dumps of equipment variable objects (DshEC, DshSV, DshDV, DshV and DshV_Value)
' to the main form's log. Each of the first four routines prints a header and stops early if the
' object is invalid. Otherwise it prints the name, format name and size, then value, nominal, max
' and min, each decoded from its pointer by DshLib.DshPtrToFmtDataString, and finally the units.
' For a list-format object, disp_linked_var walks the member vids and opens a DshV for each. It
' recurses into nested lists with a deeper indent. All output passes through OutLog, one line per
' call.
Imports DshEngClass

Namespace PrinoRix
Friend Class disp_v_info

    ''' <summary>
    ''' Adds the line feed so callers pass bare text, and sends everything to formMain.fm, which
    ''' must already exist when any display routine runs.
    ''' </summary>
    Private Shared Sub OutLog(ByVal str As String)
        formMain.fm.OutLog(str + ControlChars.Lf)
    End Sub

    '
    ' ###########################################
    ' DshEC Class Information
    ' ###########################################
    '
    Public Shared Sub disp_DshEC(ByRef info As DshEC)
        Dim str As String
        OutLog("----- DshEC Class Information -----")
        ' Validity is checked before any field is read, so an invalid object yields only the
        ' header and the "invalid" line.
        If Not info.valid Then
            OutLog("    !!  invalid")
            Exit Sub
        End If
        OutLog("    vname = " + info.name)
        OutLog("    fmt   = " + HSMS.get_ic_name(info.format))
        OutLog("    size  = " + info.size.ToString())
        ' The same format and size decode all four pointers, so value, nominal, max and min are
        ' read with one shared layout.
        str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
        OutLog("    value = " + str)
        str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
        OutLog("    nominal " + str)
        str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
        OutLog("    max   = " + str)
        str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
        OutLog("    min   = " + str)
        OutLog("    units = " + info.units)
        OutLog("")
        ' For a list, instead of a scalar value, the members are printed by vid through
        ' disp_linked_var, starting at indent level 0.
        If HSMS.SECS2_FMT_LIST = info.format Then
            disp_linked_var(info.list_vcount, info.list_vid_list, 0)
        End If
    End Sub
    '
    ' ###########################################
    ' DshSV Class Information
    ' ###########################################
    '
    Public Shared Sub disp_DshSV(ByRef info As DshSV)
        Dim str As String
        OutLog("----- DshSV Class Information -----")
        If Not info.valid Then
            OutLog("    !!  invalid")
            Exit Sub
        End If
        OutLog("    vname = " + info.name)
        OutLog("    fmt   = " + HSMS.get_ic_name(info.format))
        OutLog("    size  = " + info.size.ToString())
        str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
        OutLog("    value = " + str)
        str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
        OutLog("    nominal " + str)
        str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
        OutLog("    max   = " + str)
        str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
        OutLog("    min   = " + str)
        OutLog("    units = " + info.units)
        OutLog("")
        ' Same sequence as disp_DshEC: list members are printed by vid at indent level 0.
        If HSMS.SECS2_FMT_LIST = info.format Then
            disp_linked_var(info.list_vcount, info.list_vid_list, 0)
        End If
    End Sub
    '
    ' ###########################################
    ' DshDV Class Information
    ' ###########################################
    '
    Public Shared Sub disp_DshDV(ByRef info As DshDV)
        Dim str As String
        OutLog("----- DshDV Class Information -----")
        If Not info.valid Then
            OutLog("    !!  invalid")
            Exit Sub
        End If
        OutLog("    vname = " + info.name)
        OutLog("    fmt   = " + HSMS.get_ic_name(info.format))
        OutLog("    size  = " + info.size.ToString())
        str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
        OutLog("    value = " + str)
        str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
        OutLog("    nominal " + str)
        str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
        OutLog("    max   = " + str)
        str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
        OutLog("    min   = " + str)
        OutLog("    units = " + info.units)
        OutLog("")
        If HSMS.SECS2_FMT_LIST = info.format Then
            disp_linked_var(info.list_vcount, info.list_vid_list, 0)
        End If
    End Sub
    '
    ' ###########################################
    ' DshV Class Information
    ' ###########################################
    '
    Public Shared Sub disp_DshV(ByRef info As DshV)
        Dim str As String
        OutLog("----- DshV Class Information -----")
        If Not info.valid Then
            OutLog("    !!  invalid")
            Exit Sub
        End If
        OutLog("    vname = " + info.name)
        OutLog("    fmt   = " + HSMS.get_ic_name(info.format))
        OutLog("    size  = " + info.size.ToString())
        str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
        OutLog("    value = " + str)
        str = DshLib.DshPtrToFmtDataString(info.nominal, info.format, info.size)
        OutLog("    nominal " + str)
        str = DshLib.DshPtrToFmtDataString(info.max_value, info.format, info.size)
        OutLog("    max   = " + str)
        str = DshLib.DshPtrToFmtDataString(info.min_value, info.format, info.size)
        OutLog("    min   = " + str)
        OutLog("    units = " + info.units)
        OutLog("")
        If HSMS.SECS2_FMT_LIST = info.format Then
            disp_linked_var(info.list_vcount, info.list_vid_list, 0)
        End If
    End Sub
    '
    ' ###########################################
    ' DshV_Value Class Information
    ' ###########################################
    '
    Public Shared Sub disp_DshV_Value(ByRef info As DshV_Value)
        Dim str As String

        OutLog("----- DshV_Value Class -----")
        ' Unlike the other routines, this one has no validity check; vid, format and size are read
        ' directly.
        OutLog("         id     = " + info.vid.ToString())
        ' The format is printed as its numeric code here, not as a name through HSMS.get_ic_name.
        OutLog("         format = " + info.format.ToString())
        OutLog("         size   = " + info.size.ToString())
        str = DshLib.DshPtrToFmtDataString(info.value, info.format, info.size)
        OutLog("         v value= " + str)
        OutLog("")
    End Sub
    '
    ' ###########################################
    ' Linked variable Information
    '
    ' ###########################################
    '
    Public Shared Sub disp_linked_var(ByVal v_count As Integer, ByVal v_list() As UInteger, ByVal lvl As Integer)
        Dim str, indent As String
        Dim i, j, last As Integer
        Dim v As DshV

        ' Linked variable Information
        indent = "      "

        ' The indent is six spaces plus two per level, so lvl 0 gives 6 spaces and lvl 2 gives 10.
        ' The loop runs zero times when lvl is 0.
        For j = lvl To 1 Step -1
            indent += "  "
        Next j

        i = 0
        ' When v_count is 0, last is -1 and no member is printed. v_list must hold at least
        ' v_count entries.
        last = v_count - 1
        While i <= last
            ' A fresh DshV is built for each vid and disposed on every path out of the iteration.
            v = New DshV(v_list(i))
            If Not v.valid Then
                OutLog(" !! vid : " + v_list(i).ToString() + " invalid id")
                v.Dispose()
                ' Leaving here skips the remaining members at this level only. A calling level of
                ' the recursion disposes its own DshV and goes on with its next member.
                Exit Sub
            End If
            ' A list member shows its member count in place of a value, and its members follow on
            ' deeper-indented lines.
            If HSMS.SECS2_FMT_LIST = v.format Then
                str = v.list_vcount.ToString()
            Else
                str = DshLib.DshPtrToFmtDataString(v.value, v.format, v.size)
            End If
            OutLog(indent + i.ToString() + ". vid = " + v.id.ToString() + "  " + v.name)
            OutLog(indent + "         value = " + str)
            If HSMS.SECS2_FMT_LIST = v.format Then
                ' This recursive call comes before v.Dispose, so v is still open while its
                ' list_vid_list is walked one level deeper.
                disp_linked_var(v.list_vcount, v.list_vid_list, lvl + 1)
            End If
            v.Dispose()
            i += 1
        End While

    End Sub

End Class
End Namespace
