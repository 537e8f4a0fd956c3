''' <summary>
''' An explosion: the six frames of vHndBomb, one after another, each for a few calls of DrawEx,
''' stretched over its size.
''' </summary>
Public Class Bomb
    Inherits Chara

    Private fWait As Integer        '一コマの表示回数
    Private fCount As Integer
    Private fErase As Integer

    Public Sub New(ByVal pX As Integer, ByVal pY As Integer)
        Me.New(pX, pY, 32, 4)
    End Sub

    Protected Sub New(ByVal pX As Integer, ByVal pY As Integer, ByVal pSize As Integer, ByVal pWait As Integer)
        SetXY(pX, pY)
        SetSize(pSize, pSize)
        fWait = pWait
        fCount = 0
        fErase = 0
    End Sub

    '描画（コマを進める）
    Public Sub DrawEx()
        EDrawEx(CInt(GetX()), CInt(GetY()), CInt(GetX()) + GetW(), CInt(GetY()) + GetH(), vHndBomb(fCount \ fWait), DTRUE)
        fCount = fCount + 1
        If fCount >= 6 * fWait Then
            fErase = 1
        End If
    End Sub

    '最後のコマまで出したか
    Public Function GetErase() As Integer
        Return fErase
    End Function
End Class
