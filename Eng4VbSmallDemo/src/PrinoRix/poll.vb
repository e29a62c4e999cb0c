' Receives messages from an engine callback and copies each one, with its body, into unmanaged
' memory. It queues a pointer to the copy, and a background thread takes entries off the queue and
' dispatches them by stream and function number. The callback allocates every block and the poll
' thread frees them after dispatch. start_poll launches the thread, and stop_poll sets the shared
' flag that ends its loop.
Imports DshEngClass

Namespace PrinoRix
    Public Class poll
        Public fm As formMain = formMain.fm

        Private thread As System.Threading.Thread

        ''' <summary>
        ''' Duplicates the message body bytes into a buffer that the queued copy owns.
        ''' </summary>
        Declare Sub CopyMemory Lib "Kernel32.Dll" Alias "RtlMoveMemory" (ByVal outDest As IntPtr, ByVal inSrc As IntPtr, ByVal inNumOfBytes As UInt32)

        ''' <summary>
        ''' Queue entry pairing the transaction id with a pointer to the copied DSHMSG; the entry
        ''' itself is marshalled to unmanaged memory, so the queue holds only IntPtr values.
        ''' </summary>
        Structure POLL_MSG
            Dim trid As UInt32
            Dim mmsg As IntPtr
        End Structure

        ''' <summary>
        ''' Shared by the callback and the poll thread; each entry stays allocated until poll_thread
        ''' frees it.
        ''' </summary>
        Public Shared mlist As DshList = New DshList(128)

        Public Shared poll_event As New DshCallback.DshMsgPollEventHandler(AddressOf poll_event_handler)

        ''' <summary>
        ''' Stays 0 while running; it is checked once per loop pass, so stopping takes effect after
        ''' the current message or sleep.
        ''' </summary>
        Private Shared abort_flag As Integer = 0

        Public Sub New()
        End Sub

        Public Sub start_poll()
            abort_flag = 0
            thread = New System.Threading.Thread(AddressOf poll_thread)
            thread.Start()
        End Sub

        Public Sub stop_poll()
            abort_flag = 1
        End Sub

        Private Shared Sub poll_event_handler(ByVal trid As UInt32, ByRef mmsg As DSHMSG)
            Dim tpmsg As DSHMSG
            Dim tp As New POLL_MSG
            Dim tp_ptr As IntPtr
            Dim pmsg As IntPtr

            tp_ptr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(tp))
            pmsg = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(mmsg))

            ' Copies every field of mmsg, then swaps in an owned buffer so the engine's message
            ' can be freed below without invalidating the queued copy; a zero length gives a null
            ' buffer.
            tpmsg = mmsg
            If (mmsg.length > 0) Then
                tpmsg.buffer = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(mmsg.length + 1)
                CopyMemory(tpmsg.buffer, mmsg.buffer, CUInt(mmsg.length))
            Else
                tpmsg.buffer = IntPtr.Zero
            End If

            tp.trid = trid

            ' False because pmsg is freshly allocated and holds no prior contents to release.
            System.Runtime.InteropServices.Marshal.StructureToPtr(tpmsg, pmsg, False)
            tp.mmsg = pmsg

            System.Runtime.InteropServices.Marshal.StructureToPtr(tp, tp_ptr, False)
            mlist.put(tp_ptr)

            ' When msg_free_mode is False, the handler releases the engine's message itself; the
            ' queued copy is unaffected either way.
            If (DshEngine.msg_free_mode = False) Then
                DshEngClass.DshLib.DshFreeMessage(mmsg)
            End If
        End Sub

        Private Sub poll_thread()
            While (abort_flag = 0)
                Dim tp_ptr As IntPtr
                Dim tmsg As DSHMSG

                tp_ptr = mlist.get()

                ' An empty queue yields IntPtr.Zero here; the 10 ms sleep keeps the loop from
                ' spinning.
                If tp_ptr = IntPtr.Zero Then
                    System.Threading.Thread.Sleep(10)
                    Continue While
                End If

                Dim tp As POLL_MSG = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(tp_ptr, GetType(POLL_MSG)), POLL_MSG)

                tmsg = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(tp.mmsg, GetType(DshEngClass.DSHMSG)), DSHMSG)

                do_poll_msg_proc(tp.trid, tmsg)

                ' Frees in reverse of allocation: body buffer, then the DSHMSG block, then the
                ' queue entry.
                If (tmsg.buffer <> IntPtr.Zero) Then
                    System.Runtime.InteropServices.Marshal.FreeCoTaskMem(tmsg.buffer)
                End If
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(tp.mmsg)
                System.Runtime.InteropServices.Marshal.FreeCoTaskMem(tp_ptr)

            End While

        End Sub

        ''' <summary>
        ''' Only S7F3 and S10F3 reach a handler; every other stream/function pair is dropped with no
        ''' reply sent.
        ''' </summary>
        Private Sub do_poll_msg_proc(ByVal trid As UInt32, ByRef mmsg As DSHMSG)
            Dim smf As Integer = mmsg.stream
            Dim smc As Integer = mmsg.function

            Select Case (smf)
                Case 7
                    Select Case (smc)
                        Case 1
                        Case 3
                            s7f3_proc.s7f3(trid, mmsg)
                        Case 23
                        Case Else
                    End Select
                Case 10
                    Select Case (smc)
                        Case 3
                            s10f3_proc.s10f3(trid, mmsg)
                        Case 5
                        Case Else
                    End Select
                Case Else
            End Select
        End Sub

        Private Sub OutLog(ByVal [str] As String)
            formMain.fm.OutLog([str] + vbLf)
        End Sub
    End Class
End Namespace
