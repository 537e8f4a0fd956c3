' Player character built on Chara. It draws the sprite for its facing, moves and is clamped inside
' the SCREEN_ rectangle, fires three-way spreads into the shared oShot pool, and tests a 4 by 4
' hitbox at its centre against the oEnemy and oBallet pools. fDir ties these parts together,
' choosing both the sprite in vHndKaren and the base shot angle. Each hit lowers fHP, and once it
' runs out fOut becomes 1 for callers reading GetOut.
Imports DxLibDLL.DX

Public Class Karen
    Inherits Chara

    ''' <summary>
    ''' 1 means facing right and 0 facing left. It indexes vHndKaren and aAngle, so it must stay 0
    ''' or 1.
    ''' </summary>
    Private fDir As Integer
    Private fHP As Integer
    ''' <summary>
    ''' Starts at 0 and is set to 1 by the hit checks once fHP drops to zero or below.
    ''' </summary>
    Private fOut As Integer
    ''' <summary>
    ''' Base shot angle in degrees for each fDir: 180 when facing left, 0 when facing right.
    ''' </summary>
    Private aAngle() As Double
    ''' <summary>
    ''' Spread offsets added to the base angle, one per shot in a volley.
    ''' </summary>
    Private aAngleHos() As Double
    '生成
    '初期値の与えてある配列
    Public Sub New(ByVal pX As Integer, ByVal pY As Integer)
        aAngle = {180, 0}
        aAngleHos = {-25, 0, 25}

        '座標
        SetXY(pX, pY)
        '大きさ
        SetSize(24, 32)
        fDir = 1
        fHP = HP_MAX
        fOut = 0
    End Sub

    '描画
    Public Sub DrawEx()
        'ヒットボックス座標
        Dim aX1, aY1, aX2, aY2 As Integer
        ' The hitbox is a 4 by 4 square centred on the sprite. For example, X 100 and width 24
        ' give aX1 = 100 + 12 - 2 = 110 and aX2 = 114.
        aX1 = CInt(GetX() + GetW() / 2 - 2)
        aY1 = CInt(GetY() + GetH() / 2 - 2)
        aX2 = aX1 + 4
        aY2 = aY1 + 4

        Draw(vHndKaren(fDir))

        'ヒットボックス表示
        If vAtari = DTRUE Then
            ' Drawn only when the Atari checkbox on the startup form was ticked.
            DxLibDLL.DX.DrawFillBox(aX1, aY1, aX2, aY2, DxLibDLL.DX.GetColor(0, 0, 0))
        End If
    End Sub

    ''' <summary>
    ''' Moves first, then clamps, so the sprite may cross an edge for an instant but is pulled back
    ''' before it is drawn. For example, with width 24, ending at SCREEN_X + SCREEN_W - 10 resets X
    ''' to SCREEN_X + SCREEN_W - 24.
    ''' </summary>
    Public Sub MoveEx(ByVal pVX As Integer, ByVal pVY As Integer)
        '移動
        Move(pVX, pVY)
        ' 進行制限
        ' 座標
        Dim aX, aY As Double
        ' 大きさ
        Dim aW, aH As Double
        ' 座標
        aX = GetX()
        aY = GetY()
        ' 大きさを求める
        aW = GetW()
        aH = GetH()
        ' aX and aY were read before any SetX or SetY, so if the sprite were wider than the area,
        ' both checks would fire and the right-edge one would win.
        If aX < SCREEN_X Then
            ' たっちゃってたら直す
            SetX(SCREEN_X)
        End If
        If aX + aW > SCREEN_X + SCREEN_W Then
            ' たっちゃっているので直す
            SetX(SCREEN_X + SCREEN_W - aW)
        End If
        If aY < SCREEN_Y Then
            SetY(SCREEN_Y)
        End If
        If aY + aH > SCREEN_Y + SCREEN_H Then
            SetY(SCREEN_Y + SCREEN_H - aH)
        End If
    End Sub
    Public Sub TurnKaren()
        If fDir = 1 Then
            fDir = 0
        Else
            fDir = 1
        End If
    End Sub

    Public Sub FireShot()
        'カレンの向いている方向にあわせて、弾を発射する
        Dim aX As Integer
        Dim aY As Integer
        Dim aAng As Integer
        ' Because fDir is only ever 0 or 1, exactly one of these branches sets aX, putting the
        ' muzzle on the side being faced.
        If fDir = 1 Then
            '右向いている
            aX = CInt(GetX() + GetW())
        End If
        If fDir = 0 Then
            '左向いている
            aX = CInt(GetX())
        End If
        aY = CInt(GetY() + GetH() / 2)
        Call EMPlay(vSHndShot, DX_PLAYTYPE_BACK)
        For aSpread As Integer = 0 To 2
            ' Facing right gives -25, 0 and 25 degrees; facing left gives 155, 180 and 205.
            aAng = aAngle(fDir) + aAngleHos(aSpread)
            ' Each shot takes the first empty slot. If the pool is full, that shot is silently
            ' dropped, but the sound has already played.
            For aIndex As Integer = 0 To SHOTS_MAX - 1
                If oShot(aIndex) Is Nothing Then
                    oShot(aIndex) = New Shot(aX, aY, aAng)
                    Exit For
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Returns the index of the first enemy overlapping the hitbox, or -1. Only one hit counts per
    ''' call.
    ''' </summary>
    Public Function CheckHitEnemy() As Integer
        Dim aX, aY As Double
        Dim aW, aH As Integer
        Dim aX2, aY2 As Double
        Dim aW2, aH2 As Integer
        ' まずは常識的な座標を計算する
        aX = GetX() + GetW() / 2 - 2
        aY = GetY() + GetH() / 2 - 2
        aW = 4
        aH = 4
        ' 判定用ループ
        Dim aIndex As Integer
        CheckHitEnemy = -1
        For aIndex = 0 To ENEMIES_MAX - 1
            ' 何かが設定されているか?
            If Not (oEnemy(aIndex) Is Nothing) Then
                ' まずは座標を設定する
                aX2 = oEnemy(aIndex).GetX()
                aY2 = oEnemy(aIndex).GetY()
                aW2 = oEnemy(aIndex).GetW
                aH2 = oEnemy(aIndex).GetH
                'あたりかどうか
                If (((aX >= aX2) And (aX < aX2 + aW2)) Or
                    ((aX2 > aX) And (aX2 < aX + aW))) And
                    (((aY >= aY2) And (aY < aY2 + aH2)) Or
                    ((aY2 > aY) And (aY2 < aY + aH))) Then
                    'あたった
                    Call EMPlay(vSHndDamage, DX_PLAYTYPE_BACK)
                    CheckHitEnemy = aIndex
                    ' Type 0 enemies cost one point; any other type costs 999, which ends the run
                    ' at once.
                    If oEnemy(aIndex).GetEnemyType() = 0 Then
                        fHP = fHP - 1
                    Else
                        fHP = fHP - 999
                    End If
                    If fHP <= 0 Then
                        fHP = 0
                        fOut = 1
                    End If
                    Exit For
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same overlap test as CheckHitEnemy, applied to the oBallet pool. Here fHP is not reset to 0,
    ''' so GetHP can report a negative value.
    ''' </summary>
    Public Function CheckHitBallet() As Integer
        Dim aX, aY As Double
        Dim aW, aH As Integer
        Dim aX2, aY2 As Double
        Dim aW2, aH2 As Integer
        ' まずは常識的な座標を計算する
        aX = GetX() + GetW() / 2 - 2
        aY = GetY() + GetH() / 2 - 2
        aW = 4
        aH = 4
        ' 判定用ループ
        Dim aIndex As Integer
        CheckHitBallet = -1
        For aIndex = 0 To BALLETS_MAX - 1
            ' 何かが設定されているか?
            If Not (oBallet(aIndex) Is Nothing) Then
                ' まずは座標を設定する
                aX2 = oBallet(aIndex).GetX()
                aY2 = oBallet(aIndex).GetY()
                aW2 = oBallet(aIndex).GetW
                aH2 = oBallet(aIndex).GetH
                'あたりかどうか
                If (((aX >= aX2) And (aX < aX2 + aW2)) Or
                    ((aX2 > aX) And (aX2 < aX + aW))) And
                    (((aY >= aY2) And (aY < aY2 + aH2)) Or
                    ((aY2 > aY) And (aY2 < aY + aH))) Then
                    'あたった
                    Call EMPlay(vSHndDamage, DX_PLAYTYPE_BACK)
                    CheckHitBallet = aIndex
                    ' Shot type 3 costs 10 points; every other type costs 1.
                    If oBallet(aIndex).GetShotType = 3 Then
                        fHP = fHP - 10
                    Else
                        fHP = fHP - 1
                    End If
                    If fHP <= 0 Then
                        fOut = 1
                    End If
                    Exit For
                End If
            End If
        Next
    End Function

    Public Function GetHP() As Integer
        Return fHP
    End Function
    Public Function GetOut() As Integer
        Return fOut
    End Function

End Class
