''' <summary>
''' Startup form that launches the game. The window button passes 1 and the full-screen button
''' passes 0 to Go, which stores that mode and both checkbox states as DTRUE or DFALSE flags, then
''' calls Game. On load, Himei is checked and Atari cleared.
''' </summary>
Public Class frmStartup
    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        Call Go(1)
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        Call Go(0)
    End Sub

    Public Sub Go(ByVal inMode As Integer)
        vWinMode = inMode
        If chkHimei.Checked Then
            vHimeiFlag = DTRUE
        Else
            vHimeiFlag = DFALSE
        End If
        If chkAtari.Checked Then
            vAtari = DTRUE
        Else
            vAtari = DFALSE
        End If
        Call Game()

    End Sub

    Private Sub frmStartup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        chkHimei.Checked = True
        chkAtari.Checked = False
    End Sub
End Class
