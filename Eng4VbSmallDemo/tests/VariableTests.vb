Imports System.Threading
Imports DshEngClass

Public Class VariableTests
    ''' <summary>
    ''' Indices into the cbVSel combo, in the same order as Rig.Choose's kinds: EC, SV, DV, V.
    ''' </summary>
    Private Const X_EC As Integer = 0, X_SV As Integer = 1, X_DV As Integer = 2, X_V As Integer = 3

    <Fact>
    Public Sub EachKindFillsTheValueBoxListsAndGets()
        Using rig As New Rig()
            ' For each kind the ID at index 3 is chosen, and the same kind's ID list is read
            ' straight from the engine to get the expected name and value.
            For Each kind As Integer In New Integer() {X_EC, X_SV, X_DV, X_V}
                rig.Choose(kind, 3)
                Dim name As String = rig.Combo("cbV").Text
                Dim ids(255) As UInteger, names(255) As String
                ' n is the number of IDs returned; ids and names have room for 256 entries.
                Dim n As Integer = If(kind = X_EC, New DshEC().get_id_list(ids, names, 256),
                                   If(kind = X_SV, New DshSV().get_id_list(ids, names, 256),
                                   If(kind = X_DV, New DshDV().get_id_list(ids, names, 256), New DshV().get_id_list(ids, names, 256))))
                Assert.Equal(names(3), name)
                Dim x As New DshV(ids(3))
                ' Whatever the kind, the expected box text is read through a DshV for ids(3) and
                ' converted with its format.
                Assert.Equal(DshLib.ptr_to_string(x.value, x.format), rig.Ctl("txtVVal").Text)

                rig.Click("btnVList")
                rig.WaitLog(New String() {"EC", "SV", "DV", "V "}(kind) + " ID & Name list ===")
                ' The last ID, at n - 1, must appear in the listing, its number left-padded to
                ' five places.
                rig.WaitLog(DshLib.LeftPad(ids(n - 1).ToString(), 5) + " " + names(n - 1))

                rig.Click("btnVGet")
                rig.WaitLog("----- Value GET -----" + vbLf + " name  = " + name + vbLf + " value = " + rig.Ctl("txtVVal").Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SetStoresTheValueAndRefusesOneOutsideMinMax()
        Using rig As New Rig()
            rig.ChooseId(X_EC, "Int4Test")
            rig.Ctl("txtVVal").Text = "123"
            rig.Click("btnVSet")
            rig.WaitLog("----- Value SET -----" + vbLf + " name  = Int4Test" + vbLf + " value = 123")
            Dim v As Integer
            ' Int4Test is EC 1027; get_value returns 1 and fills v with the stored 123.
            Assert.Equal(1, New DshEC(1027).get_value(v))
            Assert.Equal(123, v)

            ' 5000 is refused with ei -3 and -5000 with ei -2; after both, the engine value and
            ' the box still hold 123.
            rig.Ctl("txtVVal").Text = "5000"
            rig.Click("btnVSet")
            rig.WaitLog("!! 設定ｴﾗｰ ei=-3 min, max値を確認をしてください。")
            rig.Ctl("txtVVal").Text = "-5000"
            rig.Click("btnVSet")
            rig.WaitLog("!! 設定ｴﾗｰ ei=-2 min, max値を確認をしてください。")
            Call New DshEC(1027).get_value(v)
            Assert.Equal(123, v)
            Assert.Equal("123", rig.Ctl("txtVVal").Text)
        End Using
    End Sub

    <Fact>
    Public Sub TextTheFormatCannotHoldIsRefused()
        Using rig As New Rig()
            rig.ChooseId(X_EC, "Int1Test")
            ' "abc" cannot be read for Int1Test (EC 1025), so the set fails with ei -1 and the
            ' value stays 0.
            rig.Ctl("txtVVal").Text = "abc"
            rig.Click("btnVSet")
            rig.WaitLog("!! 設定ｴﾗｰ ei=-1")
            Dim v As SByte
            Call New DshEC(1025).get_value(v)
            Assert.Equal(CSByte(0), v)
        End Using
    End Sub

    <Fact>
    Public Sub InfoDumpsAttributesAndListMembers()
        Using rig As New Rig()
            rig.ChooseId(X_EC, "EC_List1")
            rig.Click("btnGetInfo")
            rig.WaitLog("----- DshEC Class Information -----" + vbLf + "    vname = EC_List1" + vbLf + "    fmt   = L")
            ' EC_List1 is a list, so its members are logged by index with vid and name: 1025 at 0,
            ' 1027 at 2.
            rig.WaitLog("      0. vid = 1025  Int1Test")
            rig.WaitLog("      2. vid = 1027  Int4Test")

            rig.ChooseId(X_DV, "Temp1")
            rig.Click("btnGetInfo")
            ' For a single DV the dump gives format, size, value, nominal, max, min and units.
            rig.WaitLog("    fmt   = F4" + vbLf + "    size  = 1" + vbLf + "    value = 25.5" + vbLf + "    nominal 25" + vbLf + "    max   = 500" + vbLf + "    min   = 0" + vbLf + "    units = degC")
        End Using
    End Sub

    ''' <summary>Changes a value while the window waits between its two reads.</summary>
    Private Shared Sub ChangeSoon(ByVal id As UInteger, ByVal text As String)
        ' The value changes from another thread 300 ms later, between the window's two reads, so
        ' the logged values differ; the pointer from StringToFormatData is freed after set_value.
        Dim th As New Thread(Sub()
                                 Thread.Sleep(300)
                                 Dim v As New DshV(id)
                                 Dim p As IntPtr = DshLib.StringToFormatData(text, v.format)
                                 v.set_value(p)
                                 Runtime.InteropServices.Marshal.FreeCoTaskMem(p)
                             End Sub)
        th.Start()
    End Sub

    <Fact>
    Public Sub RefreshShowsTheValueReadAgain()
        Using rig As New Rig()
            rig.ChooseId(X_SV, "ControlState")
            ' ControlState is SV 8194: read as 1 first, then 4 once the change lands.
            ChangeSoon(8194, "4")
            rig.Click("btnRefresh")
            rig.WaitLog("value now   = 1" + vbLf + "value after = 4")
        End Using
    End Sub

    <Fact>
    Public Sub TypedGetReadsTheCurrentValue()
        Using rig As New Rig()
            rig.ChooseId(X_DV, "Temp2")
            ' Temp2 is DV 8304: 25.5 before the change, 30.25 after.
            ChangeSoon(8304, "30.25")
            rig.Click("btnGetVal")
            rig.WaitLog("value now    = 25.5" + vbLf + "value after  = 30.25")
        End Using
    End Sub

    <Fact>
    Public Sub IntPtrGetShowsTheValue()
        Using rig As New Rig()
            ' The IntPtr read logs EC Mdln as the text DEMO01, and then V EC_ArrayVar as 1.
            rig.ChooseId(X_EC, "Mdln")
            rig.Click("btnGetIntPtr")
            rig.WaitLog("EC value = DEMO01")
            rig.ChooseId(X_V, "EC_ArrayVar")
            rig.Click("btnGetIntPtr")
            rig.WaitLog("V  value = 1")
        End Using
    End Sub
End Class
