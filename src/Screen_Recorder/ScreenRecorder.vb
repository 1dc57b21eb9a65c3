' A single timer drives both recording and playback of numbered image frames, and the FileNUM text
' box is the shared frame counter between them. When Playback is checked, each tick loads the next
' frame file into the video window. Otherwise each tick captures the primary screen into the next
' file. Rec resets the counter and starts the timer, STP stops it, and the interval buttons set
' how often it ticks.
Imports System.IO
Namespace Screen_Recorder
Public Class ScreenRecorder


    Private Sub RECScreen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RECScreen.Tick
        If Playback.Checked Then
            Dim DIRECTORY As String
            Dim FILE_NUMBER As String
            Dim EXTTYPE As String

            DIRECTORY = FileDIR.Text
            FILE_NUMBER = FileNUM.Text
            EXTTYPE = FileType.Text
            ' The path is plain concatenation, so the directory box must end with a separator and
            ' the type box must include the dot, as in "frames\" & "3" & ".png".
            If Not File.Exists(DIRECTORY & FILE_NUMBER & EXTTYPE) Then
                ' Past the last frame playback stops, as Stop does.
                RECScreen.Enabled = False
                Exit Sub
            End If
            ' VB converts the text to a number, adds one and stores the result back as text. The
            ' current name was read first, so text "3" loads frame 3 and leaves "4".
            FileNUM.Text += 1
            VideoScreenWindow.VideoScreen.Load(DIRECTORY & FILE_NUMBER & EXTTYPE)

        Else
            ' The bitmap is sized to the primary screen and copied from its origin, so other
            ' monitors are not captured.
            Dim Video_Frame As New Bitmap _
                (My.Computer.Screen.Bounds.Width, _
                My.Computer.Screen.Bounds.Height)
            Dim Frame_Graphics As Graphics = Graphics.FromImage(Video_Frame)
            Frame_Graphics.CopyFromScreen(New Point(0, 0), _
                New Point(0, 0), New Size _
                (My.Computer.Screen.Bounds.Width, _
                My.Computer.Screen.Bounds.Height))
            Dim DIRECTORY As String
            Dim FILE_NUMBER As String
            Dim EXTTYPE As String

            DIRECTORY = FileDIR.Text
            FILE_NUMBER = FileNUM.Text
            EXTTYPE = FileType.Text
            ' As in playback, the old number names the file being written and the box moves on to
            ' the next one.
            FileNUM.Text += 1
            Video_Frame.Save(DIRECTORY & FILE_NUMBER & EXTTYPE)
            ' Disposing the graphics and bitmap on every tick keeps GDI resources from building up
            ' while recording.
            Frame_Graphics.Dispose()
            Video_Frame.Dispose()
        End If

    End Sub

    Private Sub VideoON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles VideoON.Click
        ' The window shown here is the surface that playback loads frames into.
        VideoScreenWindow.Show()
    End Sub

    Private Sub VideoOFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles VideoOFF.Click
        VideoScreenWindow.Hide()
    End Sub

    Private Sub INT10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT10.Click
        ' The interval is in milliseconds, and the label is 1000 divided by it, so 10 ms gives 100
        ' FPS.
        FrameRate.Text = "100 FPS"
        RECScreen.Interval = 10

    End Sub

    Private Sub INT50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT50.Click
        FrameRate.Text = "20 FPS"
        RECScreen.Interval = 50

    End Sub

    Private Sub INT100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT100.Click
        FrameRate.Text = "10 FPS"
        RECScreen.Interval = 100

    End Sub

    Private Sub INT250_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT250.Click
        FrameRate.Text = "4 FPS"
        RECScreen.Interval = 250

    End Sub

    Private Sub INT500_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT500.Click
        FrameRate.Text = "2 FPS"
        RECScreen.Interval = 500

    End Sub

    Private Sub INT1000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles INT1000.Click
        FrameRate.Text = "1 FPS"
        RECScreen.Interval = 1000

    End Sub

    Private Sub Rec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Rec.Click
        ' The counter restarts at "0" for recording and for playback alike. Recording therefore
        ' overwrites existing frames from 0 onward.
        RECScreen.Enabled = True
        FileNUM.Text = "0"

    End Sub

    Private Sub STP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles STP.Click
        ' Stopping leaves the counter as it is.
        RECScreen.Enabled = False

    End Sub

    Private Sub ScreenRecorder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load

    End Sub

    Private Sub FrameRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles FrameRate.Click

    End Sub
End Class
End Namespace
