Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports DshEngClass

Namespace PrinoRix
    ''' <summary>
    ''' Thread-safe fixed-capacity ring of pointers: the engine callback puts, the poll thread gets.
    ''' </summary>
    Public Class DshList
        Private size As Integer
        Private list() As IntPtr
        Private count As Integer = 0
        Private pptr As Integer = 0     ' put ptr
        Private gptr As Integer = 0     ' get ptr
        Private syncObject As New Object()

        Public Sub New(ByVal size As Integer)
            Me.size = size
            ReDim list(size - 1)
        End Sub

        ''' <summary>
        ''' Anything still queued when the list is collected is freed, so it must come from the COM
        ''' task allocator.
        ''' </summary>
        Protected Overrides Sub Finalize()
            clear()
            MyBase.Finalize()
        End Sub

        ''' <summary>
        ''' 0 : OK, -1 : list full (the pointer is not stored and stays the caller's).
        ''' </summary>
        Public Function put(ByVal ptr As IntPtr) As Integer
            Dim ret As Integer = 0
            Monitor.Enter(syncObject)
            Try
                If count < size Then
                    If pptr >= size Then pptr = 0
                    list(pptr) = ptr
                    pptr += 1
                    count += 1
                Else
                    ret = -1
                End If
            Finally
                Monitor.Exit(syncObject)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Items come out in the order they were put in. IntPtr.Zero means the list is empty.
        ''' </summary>
        Public Function [get]() As IntPtr
            Dim ret As IntPtr = IntPtr.Zero
            Monitor.Enter(syncObject)
            Try
                If count > 0 Then
                    If gptr >= size Then gptr = 0
                    ret = list(gptr)
                    gptr += 1
                    count -= 1
                End If
            Finally
                Monitor.Exit(syncObject)
            End Try
            Return ret
        End Function

        Public Sub clear()
            While count > 0
                Dim ptr As IntPtr = [get]()
                If ptr <> IntPtr.Zero Then
                    Marshal.FreeCoTaskMem(ptr)
                End If
            End While
        End Sub
    End Class

    ''' <summary>
    ''' The host name and its IPv4 addresses. Only the first ip_count entries of ip_list are filled.
    ''' </summary>
    Class class_Network
        Public host_name As String = ""
        Public ip_list() As String
        Public ip_count As Integer = 0

        Public Sub New()
            Dim i As Integer

            host_name = Dns.GetHostName()
            Dim hostInfo As IPHostEntry = Dns.GetHostEntry(host_name)
            Dim ips() As IPAddress = Dns.GetHostAddresses(host_name)
            i = hostInfo.AddressList.Length
            If i > 0 Then
                ReDim ip_list(i - 1)
                For i = 0 To hostInfo.AddressList.Length - 1
                    ' Only IPv4 addresses are kept, packed from index 0 up.
                    If ips(i).AddressFamily = AddressFamily.InterNetwork Then
                        ip_list(ip_count) = hostInfo.AddressList(i).ToString()
                        ip_count += 1
                    End If
                Next
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Registers the host primaries that reach poll. eng_class must be set first.
    ''' </summary>
    Public Class SECS2_MsgReg
        Public eng_class As DshEngine

        ''' <summary>
        ''' 0 when every message registers, otherwise the first nonzero result.
        ''' </summary>
        Public Function set_SECS2_msg() As Integer
            Dim ret As Integer = 0
            Do
                ' Primary msg
                ret = eng_class.set_pri_msg(7, 3)       ' S7F3
                If ret <> 0 Then Exit Do
                ret = eng_class.set_pri_msg(10, 3)      ' S10F3
            Loop While False
            Return ret
        End Function
    End Class
End Namespace
