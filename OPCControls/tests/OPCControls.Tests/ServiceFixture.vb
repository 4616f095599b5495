Imports System.Diagnostics
Imports System.IO
Imports OPCSystemsInterface

' Starts the stand-in tag service as a separate process on this machine, once for all tests.
Public Class ServiceFixture
    Implements IDisposable

    Private m_Service As Process

    Public Sub New()
        Start()
    End Sub

    Public Sub Start()
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OPCSystemsService.exe") & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        m_Service = Process.Start(psi)
        Dim ready = m_Service.StandardOutput.ReadLineAsync()
        If Not ready.Wait(30000) OrElse ready.Result Is Nothing Then Throw New TimeoutException("the stand-in service did not start")
        m_Service.StandardOutput.ReadToEndAsync()
    End Sub

    Public Sub [Stop]()
        If m_Service Is Nothing OrElse m_Service.HasExited Then Exit Sub
        m_Service.Kill()
        m_Service.WaitForExit(10000)
    End Sub

    ' What the service holds now for one tag, read through a subscription of its own.
    Public Shared Function ServiceValue(ByVal Tag As String) As Object
        RegClientChannel()
        Dim svc = CType(Activator.GetObject(GetType(IOPCSystems), "tcp://localhost:58723/OPC Systems Interface"), IOPCSystems)
        Dim id = "probe" & Guid.NewGuid().ToString()
        svc.SyncRefreshSpecificClientTagData(id, New String() {Tag})
        Dim reply = svc.SyncGetClientTagData(id)
        svc.RemoveClientTagBroadcasts(id, False)
        Dim packet = CType(reply(2), Object())
        Return packet(6)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
End Class

<CollectionDefinition("service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceFixture)
End Class

' Drives the forms of a test on this thread: pumps the message loop, answers modal dialogs.
Public Module Ui
    Public Function WaitUntil(ByVal Condition As Func(Of Boolean), Optional ByVal TimeoutMs As Integer = 15000) As Boolean
        Dim until = Now.AddMilliseconds(TimeoutMs)
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Threading.Thread.Sleep(20)
        Loop While Now < until
        Return Condition()
    End Function

    ' Shows the controls on a new form.
    Public Function ShowForm(ByVal ParamArray Controls() As Control) As Form
        Dim f As New Form
        Dim y = 0
        For Each c In Controls
            c.Top = y
            y += c.Height + 4
            f.Controls.Add(c)
        Next
        f.Show()
        Return f
    End Function

    ' Waits until the service holds Value for Tag.
    Public Sub Holds(ByVal Tag As String, ByVal Value As Object)
        Assert.True(WaitUntil(Function() Value.Equals(ServiceFixture.ServiceValue(Tag))), Tag & " = " & ServiceFixture.ServiceValue(Tag))
    End Sub

    ' What the operator's hand raises on a control, through the control's own protected handler.
    Public Sub Raise(ByVal c As Control, ByVal Handler As String, ByVal e As Object)
        c.GetType().GetMethod(Handler, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    ' A left (or right) click at the control's centre, as the window system delivers it.
    Public Sub OperatorClick(ByVal c As Control, Optional ByVal RightButton As Boolean = False)
        Dim at As New IntPtr((c.Height \ 2) << 16 Or (c.Width \ 2))
        Dim down = If(RightButton, &H204, &H201)
        Raise(c, "WndProc", Message.Create(c.Handle, down, New IntPtr(If(RightButton, 2, 1)), at))
        Raise(c, "WndProc", Message.Create(c.Handle, down + 1, IntPtr.Zero, at))
    End Sub

    ' When a dialog of type T opens (the caller then shows it modally), Answer is run on it.
    ' Stopping the returned timer ends the watch.
    Public Function WhenShown(Of T As Form)(ByVal Answer As Action(Of T)) As Timer
        Dim tm As New Timer With {.Interval = 50}
        Dim started = Now
        AddHandler tm.Tick, Sub()
                                Dim d = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                If d Is Nothing AndAlso Now < started.AddSeconds(15) Then Exit Sub
                                tm.Stop()
                                If d IsNot Nothing Then Answer(d)
                            End Sub
        tm.Start()
        Return tm
    End Function
End Module
