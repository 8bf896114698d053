Imports WindowsApplication1

' Each test drives Form1 as the program makes it, against the stand-in controller on 127.0.0.1:502.
Public Class FormJobs
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a fresh FormJobs for every Fact and calls Dispose after it, so form and unit
    ''' never carry over between tests.
    ''' </summary>
    Private form As Form1
    Private unit As Controller

    Private Sub Open()
        ' Redirects My.Settings before New Form1, so the form finds RemoteHost already set to
        ' 127.0.0.1.
        ProgramRun.PointAtThisMachine()
        form = New Form1()
        form.Show()
    End Sub

    Private Sub StartController()
        ' The constructor already calls listener.Start, so port 502 is bound at once and an early
        ' connection waits in the backlog rather than being refused.
        unit = New Controller("127.0.0.1", 502)
        ' Listen blocks until Stop makes AcceptTcpClient throw, so it runs on a background thread
        ' that cannot keep the test process alive.
        Dim t As New Thread(AddressOf unit.Listen)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub OpenConnected()
        StartController()
        Open()
        Assert.True(WaitFor(Function() Ctl("TextBox1").Text = "Wincon connected well"))
    End Sub

    Private Function Ctl(ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    Private Sub Click(ByVal name As String)
        CType(Ctl(name), Button).PerformClick()
    End Sub

    ' Pumps the form's messages and timers until the condition holds or 5 s have passed.
    Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        ' The form lives on this test thread, so only DoEvents lets its timers tick and runs the
        ' RaiseArrival calls that AxWinsock posts with BeginInvoke; without it nothing on the form
        ' changes while waiting.
        While Not condition() And DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    ' Clicks a button that opens a message box, closes the box and hands back its text (Mono's
    ' message box keeps it in msgbox_text).
    Private Function MessageOf(ByVal button As String) As String
        Dim text As String = Nothing
        ' PerformClick runs the handler on this thread and the modal box pumps its own messages,
        ' so this timer ticks while the box is open, and closing the box lets Click return.
        Dim closer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms
                                        If box IsNot form Then
                                            text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                            box.Close()
                                            Exit For
                                        End If
                                    Next
                                End Sub
        closer.Start()
        Click(button)
        ' Disposed at once so it cannot close a form opened later; if no box appeared, text stays
        ' Nothing.
        closer.Dispose()
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the controller frees port 502 for the next test's StartController.
        If unit IsNot Nothing Then unit.Stop()
        If form IsNot Nothing Then form.Dispose()
    End Sub

    <Fact>
    Public Sub StartsNotConnectedAndRetriesUntilConnected()
        Open()
        Assert.Equal("Communication is not ready. PC is trying to connect to controller now ... ", Ctl("TextBox2").Text)
        Assert.Equal(Color.LightPink, Ctl("TextBox2").BackColor)
        ' With nothing on port 502 the connect fails; the same form later reaches the controller
        ' started next, so it has to retry on its own.
        Assert.True(WaitFor(Function() Ctl("TextBox1").Text = "Communication break or Socket error !"))
        StartController()
        Assert.True(WaitFor(Function() Ctl("TextBox1").Text = "Wincon connected well"))
        Assert.True(WaitFor(Function() Ctl("TextBox2").Text Like "Receive * bytes"))
    End Sub

    <Fact>
    Public Sub InputPollPaintsPanels()
        OpenConnected()
        unit.Bits(1) = True
        unit.Bits(6) = True
        ' Panel n shows bit n-1, so bits 1 and 6 light Panel2 and Panel7 and the other six stay
        ' blue.
        Assert.True(WaitFor(Function() Ctl("Panel2").BackColor = Color.Red))
        For i As Integer = 1 To 8
            Assert.Equal(If(i = 2 Or i = 7, Color.Red, Color.Blue), Ctl("Panel" & i).BackColor)
        Next
    End Sub

    <Fact>
    Public Sub RegisterPollShowsValues()
        OpenConnected()
        ' Pairs are read low word first: 5678,1234 gives 0x12345678 = 305419896 and FFFF,7FFF
        ' gives 0x7FFFFFFF; FFFE is -2 as a signed word; 0,3F80 gives float bits 0x3F800000 = 1.
        Dim regs() As UShort = {&H5678, &H1234, &HFFFE, 300, &H0, &H3F80, &HFFFF, &H7FFF}
        regs.CopyTo(unit.Registers, 100)
        Assert.True(WaitFor(Function() Ctl("TextBox13").Text = "2147483647"))
        Assert.Equal("305419896", Ctl("TextBox7").Text)
        Assert.Equal("-2", Ctl("TextBox5").Text)
        Assert.Equal("300", Ctl("TextBox6").Text)
        Assert.Equal("1", Ctl("TextBox11").Text)
        ' 0x7FC00000 is a float NaN, which the form shows as an error text.
        unit.Registers(105) = &H7FC0
        Assert.True(WaitFor(Function() Ctl("TextBox11").Text = "ErrValue !!!"))
    End Sub

    <Fact>
    Public Sub Button1And2SwitchNetworkAddress1()
        OpenConnected()
        Click("Button1")
        ' Button1 writes bit 0 with function 5, and Panel1 turns red only once a later poll reads
        ' it back.
        Assert.True(WaitFor(Function() unit.Bits(0) And Ctl("Panel1").BackColor = Color.Red))
        Click("Button2")
        Assert.True(WaitFor(Function() Not unit.Bits(0) And Ctl("Panel1").BackColor = Color.Blue))
    End Sub

    <Fact>
    Public Sub Button3And4SetWords()
        OpenConnected()
        Ctl("TextBox8").Text = "-2"
        Ctl("TextBox9").Text = "300"
        Click("Button3")
        Click("Button4")
        Assert.True(WaitFor(Function() unit.Registers(102) = &HFFFE And unit.Registers(103) = 300))
        Assert.True(WaitFor(Function() Ctl("TextBox5").Text = "-2" And Ctl("TextBox6").Text = "300"))
    End Sub

    <Fact>
    Public Sub Button5SetsRealInFormWordOrder()
        OpenConnected()
        Ctl("TextBox10").Text = "1"
        Click("Button5")
        ' 1.0 has float bits 0x3F800000, so its high word 3F80 goes to register 105 and its low
        ' word 0 to 104.
        Assert.True(WaitFor(Function() unit.Registers(105) = &H3F80))
        Assert.Equal(0, unit.Registers(104))
        Assert.True(WaitFor(Function() Ctl("TextBox11").Text = "1"))
    End Sub

    <Fact>
    Public Sub Button6SetsLongInFormWordOrder()
        OpenConnected()
        Ctl("TextBox12").Text = "305419896"
        Click("Button6")
        ' 305419896 is 0x12345678, written low word 5678 to 106 and high word 1234 to 107.
        Assert.True(WaitFor(Function() unit.Registers(106) = &H5678 And unit.Registers(107) = &H1234))
        Assert.True(WaitFor(Function() Ctl("TextBox13").Text = "305419896"))
    End Sub

    <Fact>
    Public Sub BadInputIsRefusedAndNotSent()
        OpenConnected()
        For r As Integer = 102 To 107
            unit.Registers(r) = 7
        Next
        Ctl("TextBox8").Text = ""
        Ctl("TextBox10").Text = "NaN"
        Ctl("TextBox12").Text = "x"
        Assert.Equal("word value should be in the range of -32768 to +32767", MessageOf("Button3"))
        Assert.Equal("value error", MessageOf("Button5"))
        Assert.Equal("value should be a int32 value", MessageOf("Button6"))
        Ctl("TextBox9").Text = "5"
        Click("Button4")
        ' Registers were preset to 7, and Serve answers one connection's requests in order, so
        ' once 103 reads 5 any write sent by the refused clicks would already have landed.
        Assert.True(WaitFor(Function() unit.Registers(103) = 5))
        Assert.Equal(New UShort() {7, 5, 7, 7, 7, 7}, unit.Registers.Skip(102).Take(6))
    End Sub

    <Fact>
    Public Sub ButtonsRefuseToSendWhileOffline()
        Open()
        Assert.Equal("Communication is not healthy, can not send data to Wincon !", MessageOf("Button1"))
    End Sub

    <Fact>
    Public Sub SilentControllerTimesOut()
        ' Accepts connections into its backlog but never reads or answers, so the form connects
        ' and then waits in vain for a reply.
        Dim silent As New TcpListener(IPAddress.Loopback, 502)
        silent.Start()
        Try
            Open()
            Assert.True(WaitFor(Function() Ctl("TextBox2").Text = "Controller no response, Timeout !"))
        Finally
            silent.Stop()
        End Try
    End Sub

    ' My.Application.Run, as the program starts, in a domain of its own so that My.Settings is first
    ' read there; the window is closed once it is shown.
    <Fact>
    Public Sub SettingsAreSavedWhenTheWindowCloses()
        ' Shared values such as My.Settings.Default are per domain, so the program starts here
        ' from scratch, and Unload throws them away afterwards.
        Dim domain As AppDomain = AppDomain.CreateDomain("program", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            ' ProgramRun derives from MarshalByRefObject, so this is a proxy and SavedOnExit runs
            ' inside the new domain.
            Dim run As ProgramRun = domain.CreateInstanceAndUnwrap(GetType(ProgramRun).Assembly.FullName, GetType(ProgramRun).FullName)
            Assert.True(run.SavedOnExit())
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub
End Class

Public Class ProgramRun
    Inherits MarshalByRefObject

    ' My.Settings, with RemoteHost pointed at this machine before the form reads it.
    Public Shared Function PointAtThisMachine() As Configuration.ApplicationSettingsBase
        ' The My types are Friend to the program's assembly, so the single Default instance is
        ' reached by reflection; the change stays in memory until Save.
        Dim settings As Configuration.ApplicationSettingsBase = GetType(Form1).Assembly.GetType("WindowsApplication1.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("RemoteHost") = "127.0.0.1"
        Return settings
    End Function

    Public Function SavedOnExit() As Boolean
        Dim saved As Boolean = False
        ' SettingsSaving is raised when Save is called, so saved turns true only if the program
        ' saves its settings.
        AddHandler PointAtThisMachine().SettingsSaving, Sub() saved = True
        ' Run shows the main form and blocks in its message loop until the application shuts down.
        Dim app As ApplicationServices.WindowsFormsApplicationBase = GetType(Form1).Assembly.GetType("WindowsApplication1.My.MyProject").GetProperty("Application", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim closer As New Windows.Forms.Timer With {.Interval = 500}
        ' Ticks inside Run's message loop; OpenForms(0) is the main form Run opened, and closing
        ' it ends Run.
        AddHandler closer.Tick, Sub() Application.OpenForms(0).Close()
        closer.Start()
        app.Run(New String() {})
        Return saved
    End Function
End Class
