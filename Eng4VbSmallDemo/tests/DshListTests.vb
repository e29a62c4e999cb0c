Imports Eng4VbSmallDemo.PrinoRix

Public Class DshListTests

    <Fact>
    Public Sub RingKeepsOrderAcrossTheWrapAndRefusesWhenFull()
        ' Capacity 2: the third put is refused, one get frees a slot, the fourth put wraps to slot
        ' 0, and gets still return 1, 2, then 4 before Zero.
        Dim list As New DshList(2)
        Assert.Equal(0, list.put(New IntPtr(1)))
        Assert.Equal(0, list.put(New IntPtr(2)))
        Assert.Equal(-1, list.put(New IntPtr(3)))
        Assert.Equal(New IntPtr(1), list.get())
        Assert.Equal(0, list.put(New IntPtr(4)))
        Assert.Equal(New IntPtr(2), list.get())
        Assert.Equal(New IntPtr(4), list.get())
        Assert.Equal(IntPtr.Zero, list.get())
    End Sub
End Class
