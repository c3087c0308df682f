Imports System.IO
Imports System.Reflection
Imports System.Threading

Namespace App

    ''' <summary>
    ''' Runs 003's screens for the tests under Xvfb: each test body runs on its own STA thread with a message loop;
    ''' every window the code opens on its own (message box or dialog) is noted by its text or type and closed, after the
    ''' handler registered for its type, if any, has acted on it.
    ''' </summary>
    Friend Module Screens

        Friend ReadOnly Seen As New List(Of String)
        ''' <summary>The answer given to the message boxes (Cancel unless a test says otherwise).</summary>
        Friend Reply As DialogResult = DialogResult.Cancel
        Private ReadOnly Mine As New List(Of Form)
        Private ReadOnly Handlers As New Dictionary(Of Type, Action(Of Form))

        ' One thread runs every test body: Mono's WinForms synchronization context marshals to the first thread that used it.
        Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
        Private UiThread As Thread

        Friend Sub Run(ByVal body As Action)
            Seen.Clear() : Mine.Clear() : Handlers.Clear() : Reply = DialogResult.Cancel
            If UiThread Is Nothing Then
                UiThread = New Thread(Sub()
                                          For Each item As Action In Work.GetConsumingEnumerable()
                                              item()
                                          Next
                                      End Sub) With {.IsBackground = True}
                UiThread.SetApartmentState(ApartmentState.STA)
                UiThread.Start()
                ' Mono aborts a thread left in an unloading domain and may crash doing so: the thread ends first.
                AddHandler AppDomain.CurrentDomain.DomainUnload, Sub()
                                                                     Work.CompleteAdding()
                                                                     UiThread.Join(10000)
                                                                 End Sub
            End If
            Dim failure As Exception = Nothing
            Using done As New ManualResetEvent(False)
                Work.Add(Sub()
                             Dim Timer As New System.Windows.Forms.Timer With {.Interval = 50}
                             AddHandler Timer.Tick, AddressOf Answer
                             Timer.Start()
                             Try
                                 body()
                             Catch ex As Exception
                                 failure = ex
                             Finally
                                 Timer.Stop()
                                 Timer.Dispose()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     f.Dispose()
                                 Next
                                 done.Set()
                             End Try
                         End Sub)
                done.WaitOne()
            End Using
            If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
        End Sub

        ''' <summary>Acts on each window of type T that the code opens, before it is closed.</summary>
        Friend Sub OnOpen(Of T As Form)(ByVal handler As Action(Of T))
            Handlers(GetType(T)) = Sub(f) handler(DirectCast(f, T))
        End Sub

        Friend Function Show(Of T As Form)(ByVal form As T) As T
            Mine.Add(form)
            form.Show()
            Pump()
            Return form
        End Function

        Friend Sub Pump(Optional ByVal rounds As Integer = 20)
            For i As Integer = 1 To rounds
                Application.DoEvents()
                Thread.Sleep(10)
            Next
        End Sub

        ''' <summary>Pumps until the condition holds or the seconds run out (for work done on a background thread).</summary>
        Friend Sub PumpUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 60)
            Dim until As Date = Date.Now.AddSeconds(seconds)
            While Not condition() AndAlso Date.Now < until
                Pump(5)
            End While
        End Sub

        ''' <summary>Clicks the wizard's Next (or Finish) button.</summary>
        Friend Sub ClickNext(ByVal wizard As DevExpress.XtraWizard.WizardControl)
            Dim pending As New Stack(Of Control)(New Control() {wizard})
            While pending.Count > 0
                Dim c As Control = pending.Pop()
                If TypeOf c Is Button AndAlso (c.Text = wizard.NextText OrElse c.Text = wizard.FinishText) Then
                    DirectCast(c, Button).PerformClick()
                    Pump()
                    Return
                End If
                For Each child As Control In c.Controls
                    pending.Push(child)
                Next
            End While
            Throw New InvalidOperationException("The wizard has no Next button.")
        End Sub

        ''' <summary>Raises Activated, which Xvfb without a window manager never sends.</summary>
        Friend Sub Activate(ByVal form As Form)
            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
            Pump()
        End Sub

        Friend Function SawText(ByVal part As String) As Boolean
            Return Seen.Any(Function(s) s IsNot Nothing AndAlso s.Contains(part))
        End Function

        Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If Mine.Contains(f) OrElse Not f.Visible OrElse f.IsDisposed Then Continue For
                Mine.Add(f)
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Seen.Add(If(text IsNot Nothing, CStr(text.GetValue(f)), f.GetType().Name))
                Dim result As DialogResult = If(text IsNot Nothing, Reply, DialogResult.Cancel)
                Dim handler As Action(Of Form) = Nothing
                If Handlers.TryGetValue(f.GetType(), handler) Then
                    ' Runs after this tick, so the timer keeps answering the windows the handler opens.
                    f.BeginInvoke(New Action(Sub()
                                                 handler(f)
                                                 Close(f, result)
                                             End Sub))
                Else
                    Close(f, result)
                End If
            Next
        End Sub

        Private Sub Close(ByVal f As Form, ByVal result As DialogResult)
            If f.IsDisposed OrElse Not f.Visible Then Return
            f.DialogResult = result
            f.Close()
        End Sub

    End Module

    ''' <summary>Starts the stand-in servers (licence 8701, DbMinetra 8702, Zalrevik 8703) for the tests that reach them.</summary>
    Public Class StandInServersFixture
        Implements IDisposable

        Private ReadOnly Servers As Process

        Public Sub New()
            Dim root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
            Dim exe As String = Path.Combine(root, "stubs", "Servers", "bin", "Debug", "StandInServers.exe")
            Servers = Process.Start(New ProcessStartInfo("mono", """" & exe & """ LicenseService DbMinetraService ZalrevikService") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Servers.StandardOutput.ReadLine()
            Thread.Sleep(500)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Servers.HasExited Then Servers.Kill()
            Servers.Dispose()
        End Sub
    End Class

    <CollectionDefinition("003 screens")>
    Public Class ScreensCollection
        Implements ICollectionFixture(Of StandInServersFixture)
    End Class

End Namespace
