' Binds empty handlers to the window's load event and VideoScreen's click, so neither event does
' anything.
Namespace Screen_Recorder
Public Class VideoScreenWindow

    Private Sub VideoScreenWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Handles VideoScreen.Click requires VideoScreen to be declared WithEvents on this class.
    ''' </summary>
    Private Sub VideoScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoScreen.Click

    End Sub
End Class
End Namespace
