Imports System.Collections.Concurrent
Imports System.Runtime.ExceptionServices
Imports DeviceStub

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests' work on one thread that owns the forms, as the program's UI thread does, and
''' holds the device stand-in that the tests search and configure.
''' </summary>
Public Module Ui
    Public ReadOnly Stub As Controller = StartStub()
    Private ReadOnly Work As New BlockingCollection(Of Action)()
    Private ReadOnly Worker As Thread = StartWorker()

    Private Function StartStub() As Controller
        Dim device As New Controller()
        device.Start(IPAddress.Loopback)
        Return device
    End Function

    Private Function StartWorker() As Thread
        Dim uiThread As New Thread(Sub()
                                       For Each body In Work.GetConsumingEnumerable()
                                           body()
                                       Next
                                   End Sub)
        uiThread.IsBackground = True
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.Start()
        Return uiThread
    End Function

    Public Sub OnUi(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim done As New ManualResetEventSlim()
        Work.Add(Sub()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ExceptionDispatchInfo.Capture(ex)
                     End Try
                     done.Set()
                 End Sub)
        If Not done.Wait(TimeSpan.FromMinutes(1)) Then Throw New TimeoutException("a window was left unanswered")
        If failure IsNot Nothing Then failure.Throw()
    End Sub

    ''' <summary>Pumps messages until the condition holds or the seconds pass.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim ends = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > ends
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return condition()
    End Function

    ''' <summary>
    ''' While body runs, a timer hands each window that opens to answer once, posted so that the
    ''' timer keeps ticking for the windows that answer opens in turn.
    ''' </summary>
    Public Sub Answering(ByVal answer As Action(Of Form), ByVal body As Action)
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)().Where(Function(window) window.Visible))
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each window In Application.OpenForms.Cast(Of Form)().ToList()
                                       If window.Visible AndAlso seen.Add(window) Then window.BeginInvoke(answer, window)
                                   Next
                               End Sub
        timer.Start()
        Try
            body()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>Opens the Search window, binds to 127.0.0.1, searches there, and runs body.</summary>
    Public Sub Searching(ByVal body As Action(Of frmSearch))
        OnUi(Sub()
                 Dim search As New frmSearch()
                 search.Show()
                 Try
                     search.Bind_btn.PerformClick()
                     search.SearchMask_txt.Text = "127.0.0.1"
                     search.Search_btn.PerformClick()
                     Assert.True(WaitFor(Function() search.Controller_treeview.Nodes.Count > 0))
                     body(search)
                 Finally
                     search.Close()
                 End Try
             End Sub)
    End Sub

    ''' <summary>
    ''' Chooses Connect/Set Device on the device found, hands frmConnect to work, and returns what
    ''' the other windows showed.
    ''' </summary>
    Public Function Connecting(ByVal search As frmSearch, ByVal work As Action(Of frmConnect)) As List(Of String)
        Dim shown As New List(Of String)
        search.Controller_treeview.SelectedNode = search.Controller_treeview.Nodes(0).Nodes(1)
        Answering(Sub(window)
                      If TypeOf window Is frmConnect Then
                          work(DirectCast(window, frmConnect))
                          If window.Visible Then window.Close()
                      ElseIf Message(window) IsNot Nothing Then
                          shown.Add(Message(window))
                          window.Close()
                      Else
                          shown.Add(window.GetType().Name)
                      End If
                  End Sub, Sub() search.connectdevice_item.PerformClick())
        Return shown
    End Function

    ''' <summary>The text of a message box: Mono's keeps it in this field.</summary>
    Public Function Message(ByVal window As Form) As String
        Dim field = window.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(field Is Nothing, Nothing, CStr(field.GetValue(window)))
    End Function

    ''' <summary>Types text into an input box and presses OK.</summary>
    Public Sub Answer(ByVal window As Form, ByVal text As String)
        window.Controls.OfType(Of TextBox)().Single().Text = text
        window.Controls.OfType(Of Button)().First(Function(button) button.Text = "OK").PerformClick()
    End Sub

    Public Function Stored(ByVal address As Integer, ByVal count As Integer) As Byte()
        Return Stub.Eeprom.Skip(address).Take(count).ToArray()
    End Function
End Module
