''' <summary>
''' The boss's explosion: the frames of Bomb drawn at 128x128 over the boss, 20 calls each, about
''' two seconds in all.
''' </summary>
Public Class BigBomb
    Inherits Bomb

    Public Sub New(ByVal pX As Integer, ByVal pY As Integer)
        MyBase.New(pX, pY, 128, 20)
    End Sub
End Class
