' Thin wrappers over DxLib that rename its calls with an E prefix and return DxLib's results
' unchanged. The module also defines integer DTRUE and DFALSE flags, a stick helper that maps key
' codes to joypad bits, and a degrees-to-radians helper. Callers must follow DxLib's order: window
' settings such as ESetMode before EInit, drawing between EClear and EFlip, and EEnd last.
Imports DxLibDLL.DX

Module modEasyDxlib
    '-------------------------------------------------------
    '簡易DxLibモジュール
    Public Const DTRUE As Integer = 1
    Public Const DFALSE As Integer = 0
    'メイン・ウィンドウタイトル
    Public Function ESetTitle(ByVal inTitle As String) As Integer
        Return DxLibDLL.DX.SetMainWindowText(inTitle)
    End Function
    'ウィンドウ・モード
    Public Function ESetMode(ByVal inMode As Integer) As Integer
        Return DxLibDLL.DX.ChangeWindowMode(inMode)
    End Function
    'DxLibの初期処理
    Public Function EInit() As Integer
        Return DxLibDLL.DX.DxLib_Init()
    End Function
    'DxLibの最期処理
    Public Function EEnd() As Integer
        Return DxLibDLL.DX.DxLib_End()
    End Function
    'メッセージ・プロシージャ
    Public Function EProcMsg() As Integer
        ' DxLib returns -1 here once the window has been closed or an error occurs, which a main
        ' loop can use to stop.
        Return DxLibDLL.DX.ProcessMessage
    End Function
    '画像ロード
    Public Function ELoad(ByVal inFile As String) As Integer
        ' Returns a graphics handle for the drawing calls below, or -1 if loading fails.
        Return DxLibDLL.DX.LoadGraph(inFile)
    End Function
    '画面クリア
    Public Function EClear() As Integer
        Return DxLibDLL.DX.ClearDrawScreen()
    End Function
    '画像の描画x,y座標:独自。ハンドル,透過
    Public Function EDraw(ByVal inX As Integer, ByVal inY As Integer, ByVal inHnd As Integer, ByVal inTrans As Integer) As Integer
        ' inTrans nonzero draws with the image's transparency.
        Return DxLibDLL.DX.DrawGraph(inX, inY, inHnd, inTrans)
    End Function
    '画像の拡大・縮小描画x,y座標:独自。ハンドル,透過
    Public Function EDrawEx(ByVal inX1 As Integer, ByVal inY1 As Integer,
                            ByVal inX2 As Integer, ByVal inY2 As Integer,
                            ByVal inHnd As Integer, ByVal inTrans As Integer) As Integer
        Return DxLibDLL.DX.DrawExtendGraph(inX1, inY1, inX2, inY2, inHnd, inTrans)
    End Function
    '画像の回転描画
    'x座標 y座標 拡大率割合 回転角度32分法 グラフィックハンドル 透過 上下反転
    Public Function EDrawRo(ByVal inX As Integer, ByVal inY As Integer, ByVal inExtRate As Double, ByVal inAngle As Double, ByVal inHnd As Integer, ByVal inTrans As Integer, ByVal inTurnFlag As Integer) As Integer
        Return DxLibDLL.DX.DrawRotaGraph(inX, inY, inExtRate, inAngle, inHnd, inTrans, inTurnFlag)
    End Function
    '画像の一部描画
    'x座標 y座標 始点x座標 始点y座標 幅 高さ ハンドル 透過 反転1
    Public Function EDrawRe(ByVal inX As Integer, ByVal inY As Integer, ByVal inStartX As Integer, ByVal inStartY As Integer, ByVal inW As Integer, ByVal inH As Integer, ByVal inHnd As Integer, ByVal inTrans As Integer, ByVal inTurnFlag As Integer) As Integer
        Return DxLibDLL.DX.DrawRectGraph(inX, inY, inStartX, inStartY, inW, inH, inHnd, inTrans, inTurnFlag)
    End Function
    '描画内容を変える（フリップする）
    Public Function EFlip() As Integer
        Return DxLibDLL.DX.ScreenFlip()
    End Function
    'キーボードが押されているかどうか
    Public Function EInKey(ByVal inKey As Integer) As Integer
        ' Returns 1 while the key is held and 0 otherwise.
        Return DxLibDLL.DX.CheckHitKey(inKey)
    End Function
    'スティック１・ボタン操作
    Public Function EStick1(ByVal inType As Integer) As Integer
        Return DxLibDLL.DX.GetJoypadInputState(inType)
    End Function
    'スティック２・ボタン操作・キーコードはゲームプログラミング本位
    Public Function EStick2(ByVal inType As Integer, ByVal inKey As Integer) As Integer
        Dim aVJs As Integer '返り値
        Dim aPk As Integer  '押されているか？
        aPk = EStick1(inType)
        Select Case inKey
            Case KEY_INPUT_UP, PAD_INPUT_UP
                If (aPk And PAD_INPUT_UP) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_RIGHT, PAD_INPUT_RIGHT
                If (aPk And PAD_INPUT_RIGHT) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_LEFT, PAD_INPUT_LEFT
                If (aPk And PAD_INPUT_LEFT) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_DOWN, PAD_INPUT_DOWN
                If (aPk And PAD_INPUT_DOWN) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_C, PAD_INPUT_3
                If (aPk And PAD_INPUT_3) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_X, PAD_INPUT_2
                If (aPk And PAD_INPUT_2) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_Z, PAD_INPUT_1
                If (aPk And PAD_INPUT_1) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            Case KEY_INPUT_SPACE, PAD_INPUT_10
                If (aPk And PAD_INPUT_10) = 0 Then
                    aVJs = DFALSE
                Else
                    aVJs = DTRUE
                End If
            ' Any code not listed here reads as not pressed.
            Case Else
                aVJs = DFALSE
        End Select
        Return aVJs
    End Function
    Public Function EWait(ByVal inTime As Integer) As Integer
        ' Blocks for inTime milliseconds.
        Return DxLibDLL.DX.WaitTimer(inTime)
    End Function

    '文字の描画
    Public Function EWrite(ByVal inX As Integer, ByVal inY As Integer, ByVal inText As String, ByVal inColor As Long) As Integer
        ' CUInt throws OverflowException if inColor lies outside the unsigned 32-bit range, for
        ' example a negative value.
        Return DxLibDLL.DX.DrawString(inX, inY, inText, CUInt(inColor))
    End Function
    '' サウンド
    '１　リソース
    '１－１　ロード
    Public Function EMLoad(ByVal inFile As String) As Integer
        ' Returns a sound handle for EMPlay and EMStop, or -1 if loading fails.
        Return DxLibDLL.DX.LoadSoundMem(inFile)
    End Function
    '２　再生
    '２－１　再生
    Public Function EMPlay(ByVal inHnd As Integer, ByVal inPlayType As Integer) As Integer
        ' With DX_PLAYTYPE_BACK, as Karen uses it, the call returns at once while the sound plays
        ' on.
        Return DxLibDLL.DX.PlaySoundMem(inHnd, inPlayType)
    End Function
    '２－４　停止
    Public Function EMStop(ByVal inHnd As Integer) As Integer
        Return DxLibDLL.DX.StopSoundMem(inHnd)
    End Function

    '' 汎用関数

    ' 角度指定
    Public Function Radian(ByVal inAngle As Integer) As Double
        ' Converts whole degrees to radians. For example, 90 gives 2 * pi / 360 * 90 =
        ' 1.5707963. Fractional degrees cannot be passed.
        Return (2 * Math.PI / 360) * inAngle
    End Function

End Module
