Imports DxLibDLL.DX

''' <summary>
''' An enemy: type 0 is a Rick Deckard, 1 a mid-boss, 2 the boss. It enters at the edge behind the
''' way it faces and moves that way at RICK_SPD. A Rick or a mid-boss is out once wholly past the far
''' edge; the boss stops once wholly on screen and then goes up and down. With pShoot 1 it fires at
''' Karen every fWaits(type) frames, and the boss also screams every SAKEBI_WAIT frames.
''' </summary>
Public Class Enemy
    Inherits Chara

    Private Shared ReadOnly fSizeW() As Integer = {24, 48, 96}      '幅
    Private Shared ReadOnly fSizeH() As Integer = {32, 64, 128}     '高さ
    Private Shared ReadOnly fToughness() As Integer = {1, 10, 30}   '倒れるまでに当たる数
    Private Shared ReadOnly fPoints() As Integer = {100, 1000, 10000} '得点
    Private Shared ReadOnly fWaits() As Integer = {120, 60, 40}     '弾を撃つ間隔
    Private Const SAKEBI_WAIT = 180                                 'ボスの叫びの間隔

    Private fType As Integer
    Private fDir As Integer
    Private fShoot As Integer
    Private fHit As Integer
    Private fOut As Integer
    Private fVY As Integer
    Private fCount As Integer

    '生成
    Public Sub New(ByVal pType As Integer, ByVal pDir As Integer, ByVal pShoot As Integer)
        fType = pType
        fDir = pDir
        fShoot = pShoot
        fHit = 0
        fOut = 0
        fVY = RICK_SPD
        fCount = 0
        SetSize(fSizeW(pType), fSizeH(pType))
        ' 向いている方と反対の端から入ってくる。縦はプレイエリアの中でランダム
        If pDir = C_LEFT Then
            SetXY(SCREEN_X + SCREEN_W, SCREEN_Y + GetRand(SCREEN_H - GetH()))
        Else
            SetXY(SCREEN_X - GetW(), SCREEN_Y + GetRand(SCREEN_H - GetH()))
        End If
    End Sub

    '動作
    Public Sub MoveEx()
        Dim aVX As Integer
        If fDir = C_LEFT Then
            aVX = -RICK_SPD
        Else
            aVX = RICK_SPD
        End If

        If fType = 2 Then
            ' ボスは画面に入りきるまで進み、その後は上下に動いて去らない
            If GetX() < SCREEN_X Or GetX() + GetW() > SCREEN_X + SCREEN_W Then
                Move(aVX, 0)
            Else
                If GetY() + fVY < SCREEN_Y Or GetY() + GetH() + fVY > SCREEN_Y + SCREEN_H Then
                    fVY = -fVY
                End If
                Move(0, fVY)
            End If
        Else
            Move(aVX, 0)
            ' 向こう側の端を越えきったら消える
            If fDir = C_LEFT And GetX() + GetW() < SCREEN_X Then fOut = 1
            If fDir = C_RIGHT And GetX() > SCREEN_X + SCREEN_W Then fOut = 1
        End If

        ' カレンを狙って撃つ
        If fShoot = 1 And Not (oKaren Is Nothing) Then
            fCount = fCount + 1
            If fCount Mod fWaits(fType) = 0 Then
                FireBallet(fType)
            End If
            If fType = 2 And fCount Mod SAKEBI_WAIT = 0 Then
                FireBallet(3)
            End If
        End If
    End Sub

    '自分の中心からカレンの中心へ弾を撃つ。空きがなければ撃たない
    Private Sub FireBallet(ByVal pType As Integer)
        Dim aX, aY As Double
        Dim aAng As Integer
        aX = GetX() + GetW() / 2
        aY = GetY() + GetH() / 2
        aAng = CInt(Math.Atan2(oKaren.GetY() + oKaren.GetH() / 2 - aY, oKaren.GetX() + oKaren.GetW() / 2 - aX) * 180 / Math.PI)
        For aIndex As Integer = 0 To BALLETS_MAX - 1
            If oBallet(aIndex) Is Nothing Then
                oBallet(aIndex) = New Ballet(aX, aY, aAng, pType)
                Exit For
            End If
        Next
    End Sub

    '描画
    Public Sub DrawEx()
        Draw(vHndEnemy(fType))
    End Sub

    ''' <summary>
    ''' Same overlap test as Karen.CheckHitEnemy, between this enemy and each shot. Counts the hit
    ''' and returns the index of the first shot that hit, or -1. At most one hit is taken per call.
    ''' </summary>
    Public Function CheckHit() As Integer
        Dim aX, aY As Double
        Dim aW, aH As Integer
        Dim aX2, aY2 As Double
        Dim aW2, aH2 As Integer
        aX = GetX()
        aY = GetY()
        aW = GetW()
        aH = GetH()
        CheckHit = -1
        For aIndex As Integer = 0 To SHOTS_MAX - 1
            If Not (oShot(aIndex) Is Nothing) Then
                aX2 = oShot(aIndex).GetX()
                aY2 = oShot(aIndex).GetY()
                aW2 = oShot(aIndex).GetW
                aH2 = oShot(aIndex).GetH
                'あたりかどうか
                If (((aX >= aX2) And (aX < aX2 + aW2)) Or
                    ((aX2 > aX) And (aX2 < aX + aW))) And
                    (((aY >= aY2) And (aY < aY2 + aH2)) Or
                    ((aY2 > aY) And (aY2 < aY + aH))) Then
                    fHit = fHit + 1
                    CheckHit = aIndex
                    Exit For
                End If
            End If
        Next
    End Function

    '倒されたか（1:倒された）
    Public Function GetBreak() As Integer
        If fHit >= fToughness(fType) Then
            Return 1
        End If
        Return 0
    End Function

    '画面外に行ったか確認
    Public Function GetOut() As Integer
        Return fOut
    End Function

    '得点
    Public Function GetPts() As Integer
        Return fPoints(fType)
    End Function

    '種類（0:リック 1:中ボス 2:ボス）
    Public Function GetEnemyType() As Integer
        Return fType
    End Function
End Class
