''' <summary>
''' An enemy bullet. Like Shot, it moves in a straight line set once from its angle and flags itself
''' out on leaving the play area. Type 3 is the boss's scream.
''' </summary>
Public Class Ballet
    Inherits Chara

    Private fType As Integer
    Private fVX As Double
    Private fVY As Double
    Private fOut As Integer

    '指定された座標に、指定された角度（度）で生成
    Public Sub New(ByVal pX As Integer, ByVal pY As Integer, ByVal pAngle As Integer, ByVal pType As Integer)
        SetXY(pX, pY)
        fType = pType
        'サイズ（叫びは大きい）
        If pType = 3 Then
            SetSize(32, 32)
        Else
            SetSize(8, 8)
        End If
        fOut = 0
        '移動力を計算
        fVX = BALLET_SPD * Math.Cos(Radian(pAngle))
        fVY = BALLET_SPD * Math.Sin(Radian(pAngle))
    End Sub

    '動作
    Public Sub MoveEx()
        Move(fVX, fVY)
        ' Shot.MoveEx と同じ: どこかの辺がプレイエリアを出たら消える
        If GetX() < SCREEN_X Or GetX() + GetW() > SCREEN_X + SCREEN_W Then fOut = 1
        If GetY() < SCREEN_Y Or GetY() + GetH() > SCREEN_Y + SCREEN_H Then fOut = 1
    End Sub

    '描画
    Public Sub DrawEx()
        If fType = 3 Then
            Draw(vHndSakebi)
        Else
            Draw(vHndBallet)
        End If
    End Sub

    '画面外に行ったか確認
    Public Function GetOut() As Integer
        Return fOut
    End Function

    '弾の種類（0:リック 1:中ボス 2:ボス 3:ボスの叫び）
    Public Function GetShotType() As Integer
        Return fType
    End Function
End Class
