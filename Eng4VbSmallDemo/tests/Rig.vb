Imports System.IO
Imports System.Reflection
Imports Eng4VbSmallDemo.PrinoRix

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's main window started from DshEng4/bin as the README starts it, with the host stand-in
''' connected to it. Engine callbacks reach the window on this thread, so every wait pumps its messages.
''' </summary>
Friend Class Rig
    Implements IDisposable

    Public ReadOnly Form As formMain
    Public ReadOnly Host As Host.Host
    Public ReadOnly HostLog As New StringWriter()

    Public Sub New(Optional ByVal startEngine As Boolean = True)
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Form = New formMain()
        Form.Show()
        Host = New Host.Host("127.0.0.1", CommPort())
        Host.Out = TextWriter.Synchronized(HostLog)
        If startEngine Then
            Click("btnStart")
            Host.Start()
            WaitUntil(Function() Ctl("lampComm").BackColor = Color.Lime, "communication established")
        End If
    End Sub

    Private Shared Function CommPort() As Integer
        For Each line As String In File.ReadAllLines(Path.Combine("..", "cnf", "comm.def"))
            Dim kv() As String = line.Split("="c)
            If kv.Length = 2 AndAlso kv(0).Trim() = "port" Then Return Integer.Parse(kv(1).Trim())
        Next
        Return 5000
    End Function

    Public ReadOnly Property Log As String
        Get
            ' Each line's own line feed and the box's CR LF are read as one line break.
            Return Text.RegularExpressions.Regex.Replace(Ctl("txtLog").Text.Replace(vbCr, ""), "\n+", vbLf)
        End Get
    End Property

    ''' <summary>Pumps the window's messages until the condition holds; fails after the timeout.</summary>
    Public Sub WaitUntil(ByVal condition As Func(Of Boolean), ByVal what As String, Optional ByVal ms As Integer = 15000)
        Dim deadline As DateTime = DateTime.Now.AddMilliseconds(ms)
        While Not condition()
            If DateTime.Now > deadline Then Assert.True(False, "timed out waiting for " + what + vbLf + Log + vbLf + HostLog.ToString())
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>A control of the window by its designer name.</summary>
    Public Function Ctl(ByVal name As String) As Control
        Return CType(GetType(formMain).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form, Nothing), Control)
    End Function

    Public Function Combo(ByVal name As String) As ComboBox
        Return CType(Ctl(name), ComboBox)
    End Function

    Public Sub Click(ByVal name As String)
        CType(Ctl(name), Button).PerformClick()
    End Sub

    Public Sub WaitLog(ByVal text As String, Optional ByVal ms As Integer = 15000)
        WaitUntil(Function() Log.Contains(text), "log line '" + text + "'", ms)
    End Sub

    ''' <summary>Chooses a variable kind (EC, SV, DVVAL, V) and the index of an ID in it.</summary>
    Public Sub Choose(ByVal kind As Integer, ByVal index As Integer)
        Combo("cbVSel").SelectedIndex = kind
        Combo("cbV").SelectedIndex = index
    End Sub

    Public Sub ChooseId(ByVal kind As Integer, ByVal name As String)
        Combo("cbVSel").SelectedIndex = kind
        Choose(kind, Combo("cbV").Items.IndexOf(name))
    End Sub

    ''' <summary>A host primary sent off this thread while the window keeps handling its messages.</summary>
    Public Function HostSend(ByVal sml As String) As String
        Dim t As Task(Of String) = Task.Run(Function() Host.Send(sml))
        WaitUntil(Function() t.IsCompleted, sml, 60000)
        Return t.Result
    End Function

    Public Function HostWaitFor(ByVal name As String) As String
        Dim t As Task(Of String) = Task.Run(Function() Host.WaitFor(name, 15000))
        WaitUntil(Function() t.IsCompleted, name)
        Assert.NotNull(t.Result)
        Return t.Result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Stop()
        Form.Close()
        Form.Dispose()
    End Sub
End Class
