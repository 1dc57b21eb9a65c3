' The four jobs of Screen_Recorder, driven through the main form that the application framework
' creates, shown on the test display (Xvfb), with the form's own timer pumped by DoEvents.
Public Class ScreenRecorderTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a new class instance and so its own unique folder; the trailing separator
    ''' lets file names be appended directly, as in Folder &amp; "0.png".
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly Form As ScreenRecorder

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim app As New My.MyApplication()
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' The protected OnCreateMainForm is invoked by reflection, so the form is built exactly as
        ' the application framework would build it; the non-public MainForm property then hands it
        ' back.
        GetType(My.MyApplication).GetMethod("OnCreateMainForm", flags).Invoke(app, Nothing)
        Form = DirectCast(GetType(My.MyApplication).GetProperty("MainForm", flags).GetValue(app), ScreenRecorder)
        Form.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Recording is stopped first so that no timer tick writes into the folder after it is
        ' deleted below.
        Form.STP.PerformClick()
        ' Disposing the default preview instance means the next test gets a fresh window.
        My.MyProject.Forms.VideoScreenWindow.Dispose()
        Form.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ' Pumps messages, so that the timer ticks, until the condition holds.
    Private Sub PumpUntil(ByVal condition As Func(Of Boolean))
        ' After ten seconds the assertion fails and its message shows the last FileNUM value.
        Dim deadline = DateTime.Now.AddSeconds(10)
        Do Until condition()
            Assert.True(DateTime.Now < deadline, "FileNUM stayed at " & Form.FileNUM.Text)
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    ' Pumps until FileNUM has counted up to the given number.
    Private Sub PumpUntilFileNum(ByVal number As Integer)
        ' Using >= means that a tick that overshoots the target number still ends the wait.
        PumpUntil(Function() CInt(Form.FileNUM.Text) >= number)
    End Sub

    <Fact>
    Public Sub RecordSavesNumberedScreenshotsFromZeroAfterAnEarlierRun()
        Form.FileDIR.Text = Folder
        Form.FileType.Text = ".png"
        ' Starting from 7 checks that Rec restarts numbering at zero, which is why no 7.png may
        ' appear.
        Form.FileNUM.Text = "7"
        Form.Rec.PerformClick()
        Assert.True(Form.RECScreen.Enabled)
        PumpUntilFileNum(2)
        Form.STP.PerformClick()
        Assert.False(Form.RECScreen.Enabled)

        Dim screen = Windows.Forms.Screen.PrimaryScreen.Bounds
        For Each name In {"0.png", "1.png"}
            Using saved = Image.FromFile(Folder & name)
                Assert.Equal(screen.Size, saved.Size)
            End Using
        Next
        Assert.False(File.Exists(Folder & "7.png"))
    End Sub

    <Fact>
    Public Sub RecordFreesEachScreenshotOnceSaved()
        Form.FileDIR.Text = Folder
        Form.FileType.Text = ".png"
        ' INT10 gives the fastest 10 ms interval, so twenty frames arrive quickly.
        Form.INT10.PerformClick()
        Dim before = Diagnostics.Process.GetCurrentProcess().WorkingSet64
        Form.Rec.PerformClick()
        PumpUntilFileNum(20)
        Form.STP.PerformClick()

        ' Twenty kept 32-bit screenshots would hold twenty times this many bytes.
        Dim screen = Windows.Forms.Screen.PrimaryScreen.Bounds
        Dim grown = Diagnostics.Process.GetCurrentProcess().WorkingSet64 - before
        ' On a 1024x768 screen the limit is 8 × 1024 × 768 × 4 = 25,165,824 bytes, while twenty
        ' kept frames would need about 63 MB.
        Assert.True(grown < 8L * screen.Width * screen.Height * 4, "grew by " & grown)
    End Sub

    <Theory>
    <InlineData("INT10", 10, "100 FPS")>
    <InlineData("INT50", 50, "20 FPS")>
    <InlineData("INT100", 100, "10 FPS")>
    <InlineData("INT250", 250, "4 FPS")>
    <InlineData("INT500", 500, "2 FPS")>
    <InlineData("INT1000", 1000, "1 FPS")>
    Public Sub IntervalButtonSetsTimerAndLabel(ByVal button As String, ByVal interval As Integer, ByVal label As String)
        ' The button is looked up by its control name, and the label shows 1000 divided by the
        ' interval, for example 250 ms gives 4 FPS.
        DirectCast(Form.Controls(button), Button).PerformClick()
        Assert.Equal(interval, Form.RECScreen.Interval)
        Assert.Equal(label, Form.FrameRate.Text)
    End Sub

    <Fact>
    Public Sub PlaybackLoadsNumberedImagesIntoThePreviewInOrder()
        For number = 0 To 1
            ' The frames are 3 and 4 pixels wide, so the preview's width shows which one is
            ' loaded.
            Using frame As New Bitmap(3 + number, 3)
                frame.Save(Folder & number & ".png", Imaging.ImageFormat.Png)
            End Using
        Next
        Form.FileDIR.Text = Folder
        Form.FileType.Text = ".png"
        Form.Playback.Checked = True
        Form.INT500.PerformClick()
        Form.Rec.PerformClick()

        Dim preview = My.MyProject.Forms.VideoScreenWindow.VideoScreen
        PumpUntilFileNum(1)
        Assert.Equal(3, preview.Image.Width)
        PumpUntilFileNum(2)
        Assert.Equal(4, preview.Image.Width)

        ' There is no frame 2: playback stops there, leaving the last frame in the preview.
        PumpUntil(Function() Not Form.RECScreen.Enabled)
        ' FileNUM stays at the missing frame's number instead of moving past it.
        Assert.Equal("2", Form.FileNUM.Text)
        Assert.Equal(4, preview.Image.Width)
    End Sub

    <Fact>
    Public Sub VideoOnShowsThePreviewWindowAndVideoOffHidesIt()
        Form.VideoON.PerformClick()
        Assert.True(My.MyProject.Forms.VideoScreenWindow.Visible)
        Form.VideoOFF.PerformClick()
        Assert.False(My.MyProject.Forms.VideoScreenWindow.Visible)
    End Sub
End Class
