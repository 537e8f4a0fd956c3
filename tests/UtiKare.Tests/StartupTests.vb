<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartupTests
    ' The startup form as the program shows it (My.Forms), clicked, with the game window closed by
    ' the user half a second later, which the title screen sees.
    Private Function ClickThenCloseTheGameWindow(ByVal pButton As Func(Of frmStartup, Button)) As frmStartup
        Dim aStartup As frmStartup = Global.UtiKare.My.MyProject.Forms.frmStartup
        aStartup.Show()
        Dim aTimer As New Timer With {.Interval = 500}
        AddHandler aTimer.Tick, Sub()
                                    aTimer.Stop()
                                    Application.OpenForms(Application.OpenForms.Count - 1).Close()
                                End Sub
        aTimer.Start()
        pButton(aStartup).PerformClick()
        Return aStartup
    End Function

    <Fact>
    Public Sub WindowButtonStartsTheGameWithTheDefaultOptions()
        ClickThenCloseTheGameWindow(Function(pForm) pForm.btnWindow)
        Assert.Equal(1, vWinMode)
        Assert.Equal(DTRUE, vHimeiFlag)
        Assert.Equal(DFALSE, vAtari)
    End Sub

    <Fact>
    Public Sub ClosingTheGameWindowOnTheTitleEndsTheProgram()
        Dim aStartup As frmStartup = ClickThenCloseTheGameWindow(Function(pForm) pForm.btnFullScreen)
        Assert.Equal(0, vWinMode)
        Assert.Equal(-1, vExit)
        Assert.True(aStartup.IsDisposed)
    End Sub
End Class
