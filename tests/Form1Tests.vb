' Each test runs the real Form1 in a fresh working folder, where Mono keeps C:\ProgramData\SoftTst.txt,
' c:\c2_wt.txt and COM2 as files of those names.
Public Class Form1Tests
    Implements IDisposable

    Const TrialFile = "C:\ProgramData\SoftTst.txt"
    Const WeightFile = "c:\c2_wt.txt"
    ''' <summary>
    ''' Collects the text of every message box the closer timers close, in the order they were
    ''' closed; tests compare the whole list, so an extra box makes them fail.
    ''' </summary>
    Private ReadOnly messages As New List(Of String)
    Private scale As Process
    Private ReadOnly closers As New List(Of Timer)

    Public Sub New()
        ' A random folder under the temp path means each test starts with no trial file, no weight
        ' file and no COM2.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closers.ForEach(Sub(closer) closer.Dispose())
        ' The open forms are copied into a list first, because closing a form removes it from
        ' Application.OpenForms while the loop is still going through it.
        For Each form In Application.OpenForms.Cast(Of Form).ToList()
            form.Close()
        Next
        If scale IsNot Nothing Then Process.Start("kill", CStr(scale.Id)).WaitForExit()
    End Sub

    ' The scale stand-in streams the weights on COM2 in the working folder.
    Private Sub StartScale(ParamArray weights As String())
        ' The script is found one folder above the test binaries, in stubs/scale.
        Dim script = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "stubs", "scale")
        ' The weights become separate shell arguments, so ("00.00", "12.50") runs the script with
        ' the arguments 00.00 and 12.50.
        scale = Process.Start("bash", script & " " & String.Join(" ", weights))
        ' Waits up to 5 s for COM2 to appear, so that Form1 finds the port when it loads; if COM2
        ' never appears, the test carries on anyway.
        Pump(Function() File.Exists("COM2"), 5)
    End Sub

    ' Opens Form1 as its Main does, with a timer of the test's own that reads and closes each message box.
    Private Function Start() As Form
        ' The timer is enabled before the form is created, so its ticks can also close boxes that
        ' are shown while the form is loading.
        Dim closer As New Timer With {.Interval = 100, .Enabled = True}
        closers.Add(closer)
        AddHandler closer.Tick,
            Sub()
                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    ' Reads the box's text through a non-public field, msgbox_text, using
                    ' reflection.
                    messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                    box.Close()
                Next
            End Sub
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    ' Runs the message loop until the condition holds or the seconds run out.
    Private Shared Sub Pump(condition As Func(Of Boolean), seconds As Double)
        Dim deadline = Date.Now.AddSeconds(seconds)
        ' The condition is checked before any pumping is done, so a condition that already holds
        ' returns at once, and Pump(Function() False, n) simply runs the message loop for n
        ' seconds.
        Do Until condition() OrElse Date.Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub StartOpensTheWindow()
        Dim form = Start()
        Assert.True(form.Visible)
        Assert.Equal("PRIRERIX Weight Capture (Windows 10)", form.Text)
    End Sub

    <Fact>
    Public Sub TrialCounterSeedsAt500ThenCountsDown()
        ' The first run only seeds the counter at 500, and the second run lowers it to 499.
        Start().Close()
        Assert.Equal("500", File.ReadAllText(TrialFile))
        Dim form = Start()
        Assert.Equal("499", File.ReadAllText(TrialFile))
        Assert.Equal("499", form.Controls("usageleft").Text)
    End Sub

    <Fact>
    Public Sub TrialExpiryShowsTheMessageAndCloses()
        ' A stored count of 1 means the next start counts down to 0 and the trial expires.
        File.WriteAllText(TrialFile, "1")
        Dim form As Form = Nothing
        ' Load starts Timer1 after Close; the program then ends, and the thread here ends with it.
        Dim program As New Threading.Thread(
            Sub()
                form = Start()
                Pump(Function() form.IsDisposed, 3)
            End Sub)
        program.Start()
        ' Join waits for the program thread to end; only after that is the form assigned on that
        ' thread read here.
        program.Join()
        Assert.True(form.IsDisposed)
        Assert.Equal("สิทธ์ ในการทดลองใช้ หมดแล้ว", messages(0))
        Assert.Equal("0", File.ReadAllText(TrialFile))
    End Sub

    <Fact>
    Public Sub NoScaleShowsThePortError()
        ' The expected text comes from opening COM2 directly while no such file exists, so the
        ' test does not hard-code the error message.
        Dim expected = Assert.ThrowsAny(Of Exception)(Sub() Call New IO.Ports.SerialPort("COM2").Open()).Message
        Start()
        Pump(Function() False, 2)
        Assert.Equal({expected}, messages)
    End Sub

    <Fact>
    Public Sub ScaleSilentPastTheReadTimeoutIsReadWhenItSends()
        ' socat copies its standard input in one direction to a raw pseudo-terminal linked as
        ' COM2, which lets the test decide when bytes arrive.
        scale = Process.Start(New ProcessStartInfo("socat", "-u - PTY,link=COM2,rawer") With {.UseShellExecute = False, .RedirectStandardInput = True})
        Pump(Function() File.Exists("COM2"), 5)
        Dim form = Start()
        ' Nothing on the line for longer than the port's 3 s read timeout, then one reading.
        Pump(Function() False, 4)
        ' The carriage return ends the reading, and the file gets only the number: "   12.50 kg"
        ' is written as 2=12.50.
        scale.StandardInput.Write("ST,GS,   12.50 kg" & vbCr)
        scale.StandardInput.Flush()
        Pump(Function() form.Controls("Write_Labe").Visible, 6)
        Assert.Equal({"[G]", "2=12.50"}, File.ReadAllLines(WeightFile))
    End Sub

    <Fact>
    Public Sub LiveWeightShowsZeroAndWritesNothing()
        StartScale("00.00", "123.45")
        Dim form = Start()
        Pump(Function() False, 4)
        Assert.Equal("00.00", form.Controls("Weight").Text)
        Assert.Equal("00.00", form.Controls("ANSBox").Text)
        Assert.False(File.Exists(WeightFile))
        Assert.Empty(messages)
    End Sub

    <Fact>
    Public Sub CaptureWritesTheFirstWeightStopsReadingAndCloses()
        ' The old [A] section is kept, and the old 2=7.00 line under [G] is replaced.
        File.WriteAllText(WeightFile, "[A]" & vbCrLf & "x=1" & vbCrLf & "[G]" & vbCrLf & "2=7.00" & vbCrLf)
        ' The zero reading is passed over and 12.50 is captured; 13.00 is never shown, because
        ' reading stops once a weight is captured.
        StartScale("00.00", "12.50", "13.00")
        Dim form = Start()
        Dim shownAtClose As String = Nothing
        AddHandler form.FormClosing, Sub() shownAtClose = form.Controls("Weight").Text
        Pump(Function() form.Controls("Write_Labe").Visible, 8)
        Assert.Equal({"[A]", "x=1", "[G]", "2=12.50"}, File.ReadAllLines(WeightFile))
        Dim written = Date.Now
        Pump(Function() form.IsDisposed, 5)
        ' Form1 closes itself between 2 and 4 seconds after the weight is written.
        Assert.InRange((Date.Now - written).TotalSeconds, 2, 4)
        Assert.Equal("12.50", shownAtClose)
    End Sub

    <Fact>
    Public Sub CaptureThatCannotBeWrittenSaysSo()
        ' A folder placed at the weight file's path makes the write fail.
        Directory.CreateDirectory(WeightFile)
        StartScale("12.50")
        Dim form = Start()
        Pump(Function() messages.Any(), 6)
        ' The extra half second lets any second message box arrive, so it would show up in the
        ' list.
        Pump(Function() False, 0.5)
        Assert.Equal({"Cannot write c:\c2_wt.txt"}, messages)
        Assert.False(form.Controls("Write_Labe").Visible)
    End Sub

    <Fact>
    Public Sub BelowZeroIsWrittenAndShown()
        StartScale("-0.50")
        Dim form = Start()
        Pump(Function() form.Controls("Write_Labe").Visible, 6)
        ' A negative reading shows MinusLabe and is written with its sign.
        Assert.True(form.Controls("MinusLabe").Visible)
        Assert.Equal({"[G]", "2=-0.50"}, File.ReadAllLines(WeightFile))
    End Sub
End Class
