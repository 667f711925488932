' The jobs of MainForm, run against the stand-ins of stubs/ (dxspotter and libuser32.so), which
' the README's test command builds and names in LD_LIBRARY_PATH.
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' Matches top-level windows by class and title, returning IntPtr.Zero when none matches;
    ''' Nothing as the class name accepts any class.
    ''' </summary>
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr

    ''' <summary>
    ''' Every process a test launches goes here so that Dispose can end it.
    ''' </summary>
    Private ReadOnly started As New List(Of Process)
    Private form As MainForm

    ''' <summary>
    ''' Writes the lines to a temporary file and starts dxspotter from the directory named in
    ''' LD_LIBRARY_PATH, passing the name and the file path as arguments. It then waits for a
    ''' dialog-class window titled after the name.
    ''' </summary>
    Private Function StartSpotter(ByVal name As String, ByVal ParamArray lines As String()) As Process
        Dim file As String = Path.GetTempFileName()
        System.IO.File.WriteAllLines(file, lines)
        Dim spotter As Process = Process.Start(Path.Combine(Environment.GetEnvironmentVariable("LD_LIBRARY_PATH"), "dxspotter"), name & " " & file)
        started.Add(spotter)
        ' A window that never appears does not fail here, because WaitFor returns silently after
        ' its deadline.
        WaitFor(Function() FindWindow("#32770", "DXSpotter: " & name & " cluster") <> IntPtr.Zero)
        Return spotter
    End Function

    ''' <summary>
    ''' Polls every 50 ms for up to 20 seconds. DoEvents keeps the form's messages and timers
    ''' running in the meantime. A timeout only ends the wait, so the caller's asserts are what
    ''' report it.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(20)
        Do Until condition() OrElse Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    Private Sub ShowForm(Optional ByVal cluster As String = "")
        form = New MainForm()
        form.Show()
        ' Lets the form finish loading before its controls are touched.
        Application.DoEvents()
        Find("textBoxCluster").Text = cluster
        ' Any message box from this connect is closed by Click, and its text is discarded.
        If cluster <> "" Then Click("buttonConnect")
    End Sub

    Private Function Find(ByVal name As String) As Control
        ' Passing True also searches nested containers. Indexing the first result throws if no
        ' control has the name.
        Return form.Controls.Find(name, True)(0)
    End Function

    ' Clicks the button, and returns the text of the message box that it shows, closed, or "".
    Private Function Click(ByVal button As String) As String
        Dim message As String = ""
        ' PerformClick runs synchronously, and a modal message box blocks inside it. The box's own
        ' message loop still raises Tick, so the handler can read the box's non-public msgbox_text
        ' field and close it, which lets the click return.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       If box.GetType().Name = "MessageBoxForm" Then
                                           message = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                           box.Close()
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        CType(Find(button), Button).PerformClick()
        ' If no box was shown during the click, message keeps its initial value of "".
        timer.Dispose()
        Return message
    End Function

    ' The lines that the spotter's reply put into richTextBoxInfo.
    Private Function Reply(ByVal button As String) As String()
        ' Any message box text is ignored here.
        Click(button)
        Return CType(Find("richTextBoxInfo"), RichTextBox).Lines
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Dispose()
        For Each p As Process In started
            If Not p.HasExited Then p.Kill()
            ' Also waits on processes that had already exited, so none is left running after the
            ' test.
            p.WaitForExit()
        Next
    End Sub

    <Fact>
    Public Sub StartOpensTheMainWindow()
        ' Runs the assembly as its own mono process, with the path quoted in case it contains
        ' spaces. It is the only process started in this test, so it is started(0).
        started.Add(Process.Start("mono", """" & GetType(MainForm).Assembly.Location & """"))
        WaitFor(Function() FindWindow(Nothing, "DXSpotter Client") <> IntPtr.Zero)
        Assert.NotEqual(IntPtr.Zero, FindWindow(Nothing, "DXSpotter Client"))
        Assert.False(started(0).HasExited)
    End Sub

    <Fact>
    Public Sub ListsTheRunningSpottersAndRefreshes()
        StartSpotter("ONE")
        StartSpotter("TWO")
        ShowForm()
        Dim list As ListBox = Find("listBoxDXS")
        ' Items are sorted before comparing, so the order of the list is not checked.
        Assert.Equal({"ONE", "TWO"}, list.Items.Cast(Of String)().OrderBy(Function(s) s))
        Assert.Equal(0, list.SelectedIndex)
        StartSpotter("THREE")
        Click("buttonRefresh")
        Assert.Equal({"ONE", "THREE", "TWO"}, list.Items.Cast(Of String)().OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub ConnectNeedsACallsignAndReceivesTheClusterLines()
        StartSpotter("ONE", "Welcome", "DX de W1AW: 14025.0 JA1XYZ")
        ShowForm()
        Assert.Equal("Please select valid cluster callsign.", Click("buttonConnect"))
        Assert.Empty(Reply("buttonGetText"))
        Find("textBoxCluster").Text = "GB7DXC"
        ' Connecting replaces the info text with a single line. GetText then appends the file's
        ' lines in their order.
        Assert.Equal({"Connected to GB7DXC"}, Reply("buttonConnect"))
        Assert.Equal({"Connected to GB7DXC", "Welcome", "DX de W1AW: 14025.0 JA1XYZ"}, Reply("buttonGetText"))
    End Sub

    <Fact>
    Public Sub GetsSpotsAndAnnouncements()
        ' This builds twelve spots, K1 to K12. The announcement and the "Hello" line are inserted
        ' after the sixth spot.
        Dim spots As String() = Enumerable.Range(1, 12).Select(Function(i) "DX de K" & i & ": 7010.0 JA1XYZ").ToArray()
        StartSpotter("ONE", spots.Take(6).Concat({"To ALL de G4XYZ: contest", "Hello"}).Concat(spots.Skip(6)).ToArray())
        ShowForm("GB7DXC")
        ' Only the twelve spot lines come back; the announcement and "Hello" are filtered out.
        Assert.Equal(spots, Reply("buttonGetSpots"))
        Assert.Equal({"To ALL de G4XYZ: contest"}, Reply("buttonGetAnn"))
        ' Skip(7) leaves K8 to K12, which are the last five spots. Skip(2) on the next line leaves
        ' K3 to K12, the last ten.
        Assert.Equal(spots.Skip(7), Reply("buttonGetLast5"))
        Assert.Equal(spots.Skip(2), Reply("buttonGetLast10"))
    End Sub

    <Fact>
    Public Sub SendMessageReachesTheSpotterScreen()
        StartSpotter("ONE")
        ShowForm("GB7DXC")
        Find("textBoxMessage").Text = "SH/DX 20"
        Click("buttonSend")
        Assert.Equal({"Connected to GB7DXC", "SH/DX 20"}, Reply("buttonGetText"))
    End Sub

    <Fact>
    Public Sub CloseKeepsAConnectedSpotter()
        Dim spotter As Process = StartSpotter("ONE")
        ShowForm("GB7DXC")
        Assert.Equal("DXSpotter is still connected. Please disconnect it from the cluster first.", Click("buttonClose"))
        ' The spotter must still be alive one second after the refused close.
        Assert.False(spotter.WaitForExit(1000))
    End Sub

    <Fact>
    Public Sub CloseEndsTheSpotterOnceDisconnected()
        Dim spotter As Process = StartSpotter("ONE")
        ShowForm("GB7DXC")
        Assert.Equal({"Disconnected"}, Reply("buttonDisconnect"))
        Assert.Equal("", Click("buttonClose"))
        ' With no message box shown, the spotter must exit within five seconds.
        Assert.True(spotter.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub BottomCloseClosesTheForm()
        ShowForm()
        Click("buttonOK")
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CommandsWithNoSpotterRunning()
        ' No spotter is started in this test, so every button, including the connect in ShowForm,
        ' shows the same message.
        ShowForm("GB7DXC")
        For Each button As String In {"buttonConnect", "buttonDisconnect", "buttonClose", "buttonGetText", "buttonGetSpots", "buttonGetAnn", "buttonGetLast5", "buttonGetLast10", "buttonSend"}
            Assert.Equal("DXSpotter is not running.", Click(button))
        Next
    End Sub
End Class
