''' <summary>
''' Base of every object on the screen: a position in Double, so that moves by fractions of a pixel
''' add up, and a size in Integer.
''' </summary>
Public Class Chara
    Private fX As Double
    Private fY As Double
    Private fW As Integer
    Private fH As Integer

    '座標
    Public Sub SetXY(ByVal pX As Double, ByVal pY As Double)
        fX = pX
        fY = pY
    End Sub
    Public Sub SetX(ByVal pX As Double)
        fX = pX
    End Sub
    Public Sub SetY(ByVal pY As Double)
        fY = pY
    End Sub
    Public Function GetX() As Double
        Return fX
    End Function
    Public Function GetY() As Double
        Return fY
    End Function

    '大きさ
    Public Sub SetSize(ByVal pW As Integer, ByVal pH As Integer)
        fW = pW
        fH = pH
    End Sub
    Public Function GetW() As Integer
        Return fW
    End Function
    Public Function GetH() As Integer
        Return fH
    End Function

    '移動
    Public Sub Move(ByVal pVX As Double, ByVal pVY As Double)
        fX = fX + pVX
        fY = fY + pVY
    End Sub

    '描画（黒は透過）
    Public Sub Draw(ByVal pHnd As Integer)
        EDraw(CInt(fX), CInt(fY), pHnd, DTRUE)
    End Sub
End Class
