Public Class GameTests
    ' Every test starts from an empty play area. GameMain with no game window open plays one frame
    ' and stops, as on a closed window.
    Public Sub New()
        ObjectClear()
        For aIndex As Integer = 0 To BOMBS_MAX - 1
            oBomb(aIndex) = Nothing
        Next
        oKaren = Nothing
        oKarenBomb = Nothing
        oBigBomb = Nothing
    End Sub

    <Fact>
    Public Sub KarenMovesInsideThePlayAreaAndFiresAThreeWaySpread()
        oKaren = New Karen(2, 390)
        oKaren.MoveEx(-4, 4)
        Assert.Equal(0.0, oKaren.GetX())
        Assert.Equal(368.0, oKaren.GetY())

        oKaren.FireShot()
        For aIndex As Integer = 0 To 2
            Assert.Equal(24.0, oShot(aIndex).GetX())
            oShot(aIndex).MoveEx()
        Next
        Assert.True(oShot(0).GetY() < 384)
        Assert.Equal(384.0, oShot(1).GetY())
        Assert.True(oShot(2).GetY() > 384)
        Assert.Null(oShot(3))
    End Sub

    <Fact>
    Public Sub AShotDestroysARickScoresItsPointsAndLeavesAnExplosion()
        Dim aRick As New Enemy(0, C_LEFT, 0)
        aRick.SetXY(100, 100)
        oEnemy(0) = aRick
        oShot(0) = New Shot(105, 110, 0)

        GameMain()

        Assert.Equal(CLng(aRick.GetPts()), vScore)
        Assert.True(aRick.GetPts() > 0)
        Assert.Null(oEnemy(0))
        Assert.Null(oShot(0))
        Assert.NotNull(oBomb(0))
    End Sub

    <Fact>
    Public Sub RicksLeaveTheScreenAndTheBossStaysOnIt()
        For Each aDir As Integer In {C_LEFT, C_RIGHT}
            Dim aRick As New Enemy(0, aDir, 0)
            For aFrame As Integer = 1 To 400
                aRick.MoveEx()
            Next
            Assert.Equal(1, aRick.GetOut())
            Assert.True(aRick.GetX() + aRick.GetW() < 0 Or aRick.GetX() > 640)
        Next

        Dim aBoss As New Enemy(2, C_LEFT, 0)
        For aFrame As Integer = 1 To 2000
            aBoss.MoveEx()
        Next
        Assert.Equal(0, aBoss.GetOut())
        Assert.InRange(aBoss.GetX(), 0, 640 - aBoss.GetW())
        Assert.InRange(aBoss.GetY(), 80, 400 - aBoss.GetH())
    End Sub

    <Fact>
    Public Sub EnemiesThatShootAimAtKaren()
        oKaren = New Karen(100, 200)
        Dim aRick As New Enemy(0, C_LEFT, 1)
        aRick.SetXY(500, 300)
        Dim aQuiet As New Enemy(0, C_LEFT, 0)
        For aFrame As Integer = 1 To 200
            aRick.MoveEx()
            aQuiet.MoveEx()
        Next
        Assert.Equal(0, oBallet(0).GetShotType())
        Assert.Null(oBallet(1))
        For aFrame As Integer = 1 To 200
            If Not (oBallet(0) Is Nothing) Then oBallet(0).MoveEx()
            If oKaren.CheckHitBallet() = 0 Then Exit For
        Next
        Assert.Equal(24, oKaren.GetHP())
    End Sub

    <Fact>
    Public Sub BulletsAndContactCostKarenHPByTheirType()
        oKaren = New Karen(100, 200)
        oBallet(0) = New Ballet(111, 215, 0, 0)
        Assert.Equal(0, oKaren.CheckHitBallet())
        Assert.Equal(24, oKaren.GetHP())
        oBallet(0) = New Ballet(111, 215, 0, 3)
        oKaren.CheckHitBallet()
        Assert.Equal(14, oKaren.GetHP())

        oEnemy(0) = New Enemy(0, C_LEFT, 0)
        oEnemy(0).SetXY(105, 205)
        Assert.Equal(0, oKaren.CheckHitEnemy())
        Assert.Equal(13, oKaren.GetHP())
        oEnemy(0) = New Enemy(1, C_LEFT, 0)
        oEnemy(0).SetXY(105, 205)
        oKaren.CheckHitEnemy()
        Assert.Equal(0, oKaren.GetHP())
        Assert.Equal(1, oKaren.GetOut())
    End Sub

    <Fact>
    Public Sub ARoundEndsInGameOverWhenKarenRunsOutOfHP()
        oEnemy(0) = New Enemy(1, C_LEFT, 0)
        oEnemy(0).SetXY(300, 220)
        ' The boss has just been destroyed: Karen falls while its explosion plays.
        oBigBomb = New BigBomb(400, 150)
        EInit()
        Try
            GameMain()
        Finally
            EEnd()
        End Try
        Assert.Equal(1, vExit)
        Assert.Null(oKaren)
    End Sub

    <Fact>
    Public Sub ARoundEndsInGameClearWithTheBonusWhenTheBossIsDestroyed()
        ' A twin of the boss counts the hits it takes, so that the boss is left one hit short.
        Dim aBoss As New Enemy(2, C_LEFT, 1)
        Dim aTwin As New Enemy(2, C_LEFT, 1)
        aBoss.SetXY(400, 150)
        aTwin.SetXY(400, 150)
        Do
            oShot(0) = New Shot(450, 200, 0)
            aTwin.CheckHit()
            If aTwin.GetBreak() = 1 Then Exit Do
            aBoss.CheckHit()
        Loop
        oEnemy(0) = aBoss
        vHiscore = 5000
        EInit()
        Try
            GameMain()
            GameClear()
        Finally
            EEnd()
        End Try
        Assert.Equal(2, vExit)
        Assert.InRange(vSaveHP, 1, 25)
        Assert.Equal(CLng(aBoss.GetPts() + vSaveHP * 100), vScore)
        Assert.Equal(vScore, vHiscore)
    End Sub
End Class
