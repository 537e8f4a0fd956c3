' Runs a DxLib shooting game in which Karen fires at waves of enemies until she falls or the
' boss's big explosion ends. Game loops title → GameMain → OverProc → result screen until vExit
' becomes -1. GameInit must run once first to start the library and load every handle. GameMain
' runs one round frame by frame over fixed arrays of shots, enemies, enemy bullets and explosions,
' where a slot holding Nothing is free. Spawns come from frame counters, collisions are reported
' by the objects' CheckHit methods, and a fade-out ends the round with vExit 1 (over) or 2
' (clear). Shot is one player bullet that flies straight at a velocity derived from its angle and
' flags itself once it leaves the play area.
Imports DxLibDLL.DX

Module modUtikare

    'ゲーム用変数
    Public vWinMode As Integer
    Public vHimeiFlag As Integer
    Public vAtari As Integer
    Public vExit As Integer         'ゲーム終了フラグ(-1=終了、0=通常、1=ゲームオーバー、2=ゲームクリア）
    Public vScore As Long
    Public vHiscore As Long
    Public vTime As Integer

    'グラフィック管理変数
    Public vHndBack As Integer      '0:背景
    Public vHndKaren(2) As Integer  '0:カレン左向き 1:カレン右向き 
    Public vHndTitle As Integer     'タイトル
    Public vHndClear As Integer     'ゲームクリア
    Public vHndOver As Integer      'ゲームオーバー
    Public oKaren As Karen          'カレンオブジェクト
    Public vHndShot As Integer      '0:ショット
    Public vHndEnemy(3) As Integer  '0:リック・デッカード 1:中ボス  2:ボス
    Public vHndBallet As Integer    '弾
    Public vHndSakebi As Integer    '叫び
    ''' <summary>
    ''' Loops in this module only touch indexes 0 to N-1 of these pools, and a new object always
    ''' takes the lowest free slot.
    ''' </summary>
    Public oShot(SHOTS_MAX) As Shot        'ショットオブジェクト用変数
    Public oEnemy(ENEMIES_MAX) As Enemy      'エネミーオブジェクト用変数
    Public oBallet(BALLETS_MAX) As Ballet    'エネミーの弾のオブジェクト用変数
    Public oKarenBomb As Bomb       'カレンの爆破オブジェクト用変数
    Public oBigBomb As BigBomb

    Public vHndBomb(6) As Integer   '0:爆破効果
    Public oBomb(BOMBS_MAX) As Bomb        '爆破効果オブジェクト用変数

    '効果音管理変数
    Public vSHndShot As Integer     '0:ショット
    Public vSHndHit As Integer      '0:爆破音
    Public vSHndRickHimei As Integer    '0:リックの断末魔
    Public vSHndDamage As Integer   '0:食らった時
    Public vSHndBomb As Integer     '0:爆弾
    Public vSHndOut As Integer      '0:爆破音SE
    Public vSHndBGM As Integer      '0:BGM「Expenditure」

    ''' <summary>
    ''' Copied from Karen's HP at the moment the boss explosion ends, then read by GameClear for the
    ''' bonus, so damage after that moment does not change it.
    ''' </summary>
    Public vSaveHP As Integer

    'ゲームのメイン処理
    Sub Game()
        ' Runs once, before the first Title, because every later step draws or plays handles it
        ' loads.
        GameInit()          '一度だけの初期化処理

        Do
            Title()         'タイトル画面

            If vExit = -1 Then
                Exit Do
            End If

            GameMain()      'ゲームメイン
            OverProc()      '終了処理

            If vExit = -1 Then
                Exit Do
            End If

            ' Any vExit other than 1 or 2 here shows no result screen and returns straight to the
            ' title.
            If vExit = 1 Then
                GameOver()
            ElseIf vExit = 2 Then
                GameClear()
            End If
        Loop While vExit <> -1

        'ゲームの終了処理
        GameEnd()
    End Sub

    '一度だけ行う初期化処理
    Sub GameInit()
        frmStartup.Hide()

        ESetMode(vWinMode)
        ESetTitle("撃ちまくれ！カレンさん！")

        'DXライブラリの初期化処理
        If EInit() = -1 Then    'エラーが起きたら直ちに終了
            MsgBox("DXLibの初期化中にエラーが発生しました")
            EEnd()
            End
        End If

        'Imagesフォルダからビットマップイメージを読み込み
        vHndBack = ELoad("m\back.bmp")
        vHndKaren(0) = ELoad("m\karenL.bmp")    'カレン左向き
        vHndKaren(1) = ELoad("m\karenR.bmp")    'カレン右向き
        vHndShot = ELoad("m\shot.bmp")
        vHndEnemy(0) = ELoad("m\rick_1.bmp")    '雑魚
        vHndEnemy(1) = ELoad("m\rick_mboss.bmp")    '中ボス
        vHndEnemy(2) = ELoad("m\rick_boss.bmp") 'ボス
        vHndBallet = ELoad("m\bal.bmp")         '弾
        vHndSakebi = ELoad("m\bossbal.bmp")  '叫び
        ' Splits the sheet into 6 frames of 32×32 laid out 2 across and 3 down, storing the
        ' handles in vHndBomb(0) to vHndBomb(5).
        LoadDivGraph("m\bomb.bmp", 6, 2, 3, 32, 32, vHndBomb)
        vHndTitle = ELoad("m\title.bmp")
        vHndClear = ELoad("m\clear.bmp")
        vHndOver = ELoad("m\gameover.bmp")

        vSHndShot = EMLoad("m\shot.mp3")
        vSHndHit = EMLoad("m\hit.wav")
        vSHndDamage = EMLoad("m\damage.wav")
        vSHndRickHimei = EMLoad("m\scream1.mp3")
        vSHndOut = EMLoad("m\scream-woman1.mp3")
        ' The starting hi-score is set here only, so it carries over between rounds but starts at
        ' 5000 on each run.
        vHiscore = 5000
    End Sub

    'ゲームのメイン
    Sub GameMain()
        Dim X As Double, Y As Double, i, j, r As Integer
        Dim iWait As Integer = RAPID_SPD
        Dim frame_start As Integer
        ' Counts seconds. Each time it reaches zero, the spawn countdown's restart value is cut.
        Dim level_up_time As Integer = DIFF_UP 'レベル上げまでの時間(Sec)
        ' pop_wait counts frames down to the next enemy wave and is refilled from level_s. At the
        ' start a wave comes every 50 frames, about 0.83 s at 60 fps. After 30 s it is every 45
        ' frames, and the gap never drops below 5.
        Dim pop_wait As Integer = ZAKO_POP 'レベル上げ値
        Dim level_s As Integer = pop_wait
        ' Once set to 1, input, spawning and Karen's collisions stop while drawing continues, so
        ' the screen fades with the last scene still moving.
        Dim f_gmEnd_Exit As Integer = 0 '画面遷移・ゲーム終了後1秒エクジット フラグ
        Dim gmEnd_Exit_Brigth As Integer 'ゲーム終了後1秒後遷移の輝度変更用
        Dim lSeqCnt As Integer = 0 'シーケンスカウンタ
        Dim fTurnWait As Integer = 0 'カレン振り向き用ウエイトカウンタ 

        vScore = 0
        vTime = 180
        Dim frames_to_sec As Integer = 60 '制限時間設定数値

        '各ゲームオブジェクトの生成
        oKaren = New Karen(320, 240)

        'BGM開始
        EMPlay(vSHndBGM, DX_PLAYTYPE_LOOP)

        Do
            frame_start = GetNowCount()

            'メイン処理開始
            EClear() 'クリア
            '徐々に黒くする描画処理-----start
            If f_gmEnd_Exit = 1 Then
                ' Brightness starts at 255 and drops by 1 per frame, so the fade lasts 255 frames,
                ' about 4.25 s, before the loop exits.
                SetDrawBright(gmEnd_Exit_Brigth, gmEnd_Exit_Brigth, gmEnd_Exit_Brigth)
                gmEnd_Exit_Brigth = gmEnd_Exit_Brigth - 1
                If gmEnd_Exit_Brigth <= 0 Then
                    Exit Do
                End If
            End If
            '徐々に黒くする描画処理-----end
            WriteInfo()  'インフォメーション表示

            EDraw(SCREEN_X, SCREEN_Y, vHndBack, 0) '背景描画

            'カレンの処理
            X = 0
            Y = 0
            If Not (oKaren Is Nothing) And f_gmEnd_Exit = 0 Then

                ' DX_INPUT_KEY_PAD1 merges keyboard and pad 1 into one bit mask, so arrow keys and
                ' the stick both set these bits.
                j = GetJoypadInputState(DX_INPUT_KEY_PAD1) 'ｘボックス360パッドの入力取得

                '上キー
                If (Not ((j And PAD_INPUT_UP) = 0)) Then
                    Y = -KAREN_SPD
                End If

                '下キー
                If (Not ((j And PAD_INPUT_DOWN) = 0)) Then
                    ' Because down is checked after up, holding both moves Karen down. The same
                    ' order makes right win over left.
                    Y = KAREN_SPD
                End If

                '左キー
                If (Not ((j And PAD_INPUT_LEFT) = 0)) Then
                    X = -KAREN_SPD
                End If

                '右キー
                If (Not ((j And PAD_INPUT_RIGHT) = 0)) Then
                    X = KAREN_SPD
                End If

                'A(決定)キー
                If (Not ((j And PAD_INPUT_A) = 0)) Then
                    ' fTurnWait makes turning edge-triggered: holding A turns Karen once, and she
                    ' turns again only after A is released and pressed again.
                    If (fTurnWait = 0) Then
                        oKaren.TurnKaren()
                        fTurnWait = 1
                    End If
                Else
                    fTurnWait = 0
                End If

                'B(キャンセル)キー
                If (Not ((j And PAD_INPUT_B) = 0)) Then
                    ' iWait is reset to 10 on firing and lowered once per frame below. Holding B
                    ' therefore fires once every 10 frames, about 6 shots per second, and the
                    ' first shot of a round comes after 10 frames.
                    If iWait <= 0 Then
                        oKaren.FireShot()
                        iWait = RAPID_SPD
                    End If
                End If

                oKaren.MoveEx(X, Y)
            End If

            '描画
            If Not (oKaren Is Nothing) Then
                ' Drawing is outside the input block, so Karen stays visible during the fade.
                oKaren.DrawEx()
            End If

            'ショットの処理
            For i = 0 To SHOTS_MAX - 1
                If Not (oShot(i) Is Nothing) Then
                    oShot(i).MoveEx()
                    ' An out-of-bounds shot is removed before drawing, so it is never drawn on the
                    ' frame it leaves.
                    If oShot(i).GetOut() = 1 Then
                        oShot(i) = Nothing
                    Else
                        oShot(i).DrawEx()
                    End If
                End If
            Next

            '連射用カウント
            iWait = iWait - 1
            If iWait <= 0 Then iWait = 0

            'エネミーの発生
            If Not (oKaren Is Nothing) And f_gmEnd_Exit = 0 Then
                pop_wait = pop_wait - 1
                If pop_wait <= 0 Then
                    pop_wait = level_s
                    ' Each wave tries to place two ordinary enemies (first argument 0) in the
                    ' first free slots. If the pool is full, no enemy is made and nothing is
                    ' reported.
                    For i = 1 To 2
                        For j = 0 To ENEMIES_MAX - 1
                            If oEnemy(j) Is Nothing Then
                                ' Once the timer shows BOSS!, the second argument is fixed at 1
                                ' instead of a random 0 or 1 from GetRand(1).
                                If vTime <= 0 Then
                                    r = 1
                                Else
                                    r = GetRand(1)
                                End If
                                oEnemy(j) = New Enemy(0, r, GetRand(1))
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If

            '中ボスエネミーの発生
            lSeqCnt = lSeqCnt + 1
            ' The clamp keeps the counter from growing without limit and makes each exact value
            ' below tested for fire only once per round.
            If lSeqCnt >= 99999 Then lSeqCnt = 99999
            ' At 60 frames per second, 3600 and 7200 frames are 60 s and 120 s. Each mid-boss
            ' takes the first free enemy slot.
            If (lSeqCnt = 3600 Or lSeqCnt = 7200) And Not (oKaren Is Nothing) And f_gmEnd_Exit = 0 Then '60秒と120秒で中ボス現れる
                For i = 0 To ENEMIES_MAX - 1
                    If oEnemy(i) Is Nothing Then
                        oEnemy(i) = New Enemy(1, GetRand(1), 1)
                        Exit For
                    End If
                Next
            End If

            'ボスエネミーの発生
            If lSeqCnt = 10800 Then
                For i = 0 To ENEMIES_MAX - 1
                    If oEnemy(i) Is Nothing Then
                        oEnemy(i) = New Enemy(2, 0, 1)
                        Exit For
                    End If
                Next
            End If

            '敵の処理（移動処理と描画処理）
            For i = 0 To ENEMIES_MAX - 1
                If Not (oEnemy(i) Is Nothing) Then
                    oEnemy(i).MoveEx()
                    ' GetBreak is read after MoveEx. A broken enemy gets the hit sound and a small
                    ' explosion at its position, and its slot is freed without adding score.
                    If oEnemy(i).GetBreak() = 1 Then
                        EMPlay(vSHndHit, DX_PLAYTYPE_BACK)
                        'インチャージの断末魔
                        If vHimeiFlag = DTRUE Then
                            EMPlay(vSHndRickHimei, DX_PLAYTYPE_BACK)
                        End If
                        ' The explosion takes the first free slot. If all are busy, it is skipped
                        ' and the enemy is still removed.
                        For j = 0 To BOMBS_MAX - 1
                            If oBomb(j) Is Nothing Then
                                oBomb(j) = New Bomb(oEnemy(i).GetX(), oEnemy(i).GetY())
                                Exit For
                            End If
                        Next
                        oEnemy(i) = Nothing
                    ElseIf oEnemy(i).GetOut() = 1 Then
                        oEnemy(i) = Nothing
                    Else
                        If Not (oEnemy(i) Is Nothing) Then
                            oEnemy(i).DrawEx()
                        End If
                    End If
                End If
            Next

            '敵とショットとの当たり判定処理
            For i = 0 To ENEMIES_MAX - 1
                If Not (oEnemy(i) Is Nothing) Then
                    '敵のカウントをアップ
                    r = oEnemy(i).CheckHit()
                    If r <> -1 Then 'ショットにあたった
                        oShot(r) = Nothing
                        j = oEnemy(i).GetBreak()
                        If j >= 1 Then '敵が倒された時
                            ' Points are added only when GetBreak returns exactly 1. Any other
                            ' value of 1 or more still removes the enemy but scores nothing.
                            If j = 1 Then '一つだけ加算
                                vScore = vScore + oEnemy(i).GetPts()
                            End If
                            ' A type 2 enemy gets one BigBomb instead of the small explosion and
                            ' sounds, replacing any oBigBomb already running. When it finishes,
                            ' the round ends as a clear.
                            If oEnemy(i).GetEnemyType() = 2 Then
                                oBigBomb = New BigBomb(oEnemy(i).GetX(), oEnemy(i).GetY())
                                'ボスを倒した時処理
                            Else
                                EMPlay(vSHndHit, DX_PLAYTYPE_BACK)
                                'インチャージの断末魔
                                If vHimeiFlag = DTRUE Then
                                    EMPlay(vSHndRickHimei, DX_PLAYTYPE_BACK)
                                End If
                                For s = 0 To BOMBS_MAX - 1
                                    If oBomb(s) Is Nothing Then
                                        oBomb(s) = New Bomb(oEnemy(i).GetX(), oEnemy(i).GetY())
                                        Exit For
                                    End If
                                Next
                            End If

                            oEnemy(i) = Nothing
                        End If
                    End If
                End If
            Next

            'カレンと敵との当たり判定処理
            If Not (oKaren Is Nothing) And f_gmEnd_Exit = 0 Then
                ' CheckHitEnemy returns the index of the enemy touched or -1. That enemy is
                ' removed on contact, and GetOut then reports whether Karen is finished.
                r = oKaren.CheckHitEnemy()
                If r <> -1 Then 'カレンに接触
                    oEnemy(r) = Nothing
                    If oKaren.GetOut() = 1 Then
                        EMPlay(vSHndOut, DX_PLAYTYPE_BACK)
                        oKarenBomb = New Bomb(oKaren.GetX(), oKaren.GetY())
                        ' With oKaren set to Nothing, every Karen block is skipped and spawning
                        ' stops, but the round runs on until her explosion finishes.
                        oKaren = Nothing
                    End If
                End If
            End If

            '敵の弾の処理（移動処理と描画処理）
            For i = 0 To BALLETS_MAX - 1
                If Not (oBallet(i) Is Nothing) Then
                    oBallet(i).MoveEx()
                    If oBallet(i).GetOut() = 1 Then
                        oBallet(i) = Nothing
                    Else
                        oBallet(i).DrawEx()
                    End If
                End If
            Next

            'カレンと敵の弾との当たり判定処理
            If Not (oKaren Is Nothing) And f_gmEnd_Exit = 0 Then
                r = oKaren.CheckHitBallet()
                If r <> -1 Then 'カレンに接触
                    oBallet(r) = Nothing
                    If oKaren.GetOut() = 1 Then
                        EMPlay(vSHndOut, DX_PLAYTYPE_BACK)
                        oKarenBomb = New Bomb(oKaren.GetX(), oKaren.GetY())
                        oKaren = Nothing
                    End If
                End If
            End If

            '爆発の処理（移動処理と描画処理）
            For i = 0 To BOMBS_MAX - 1
                If Not (oBomb(i) Is Nothing) Then
                    oBomb(i).DrawEx()
                    If oBomb(i).GetErase() = 1 Then
                        oBomb(i) = Nothing
                    End If
                End If
            Next


            '自機の爆破処理
            If Not (oKarenBomb Is Nothing) Then
                ' Only when Karen's explosion reports it is erased does the fade start with vExit
                ' = 1.
                oKarenBomb.DrawEx()
                If oKarenBomb.GetErase() = 1 Then
                    oKarenBomb = Nothing
                    f_gmEnd_Exit = 1 '1を代入すればエクジットフラグON
                    gmEnd_Exit_Brigth = 255
                    vExit = 1
                End If
            End If

            'ボス倒した時爆処理
            If Not (oBigBomb Is Nothing) Then
                oBigBomb.DrawEx()
                If oBigBomb.GetErase() = 1 Then
                    oBigBomb = Nothing
                    ' If Karen fell during the explosion, her own explosion ends the round instead.
                    If Not (oKaren Is Nothing) Then
                        ' The HP is saved before the fade, while oKaren still exists, because
                        ' GameClear runs after GameMain has returned.
                        vSaveHP = oKaren.GetHP()
                        f_gmEnd_Exit = 1 '1を代入すればエクジットフラグON
                        gmEnd_Exit_Brigth = 255
                        vExit = 2
                    End If
                End If
            End If

            EFlip() 'バックバッファを表画面に反映

            ' A closed window or Escape leaves at once with vExit = -1 and no fade. Game still
            ' runs OverProc and then stops instead of showing a result.
            If EProcMsg() = -1 Then
                vExit = -1
                Exit Sub
            End If

            If EInKey(KEY_INPUT_ESCAPE) = 1 Then
                vExit = -1
                Exit Sub
            End If

            ' The hi-score follows the score every frame. The wait loop after it spins until more
            ' than 50/3 ≈ 16.7 ms have passed since frame_start, so with whole-millisecond counts
            ' each frame takes at least 17 ms.
            UpdateHiscore()

            '1/60秒待つ
            Do Until GetNowCount() - frame_start > 50 / 3
            Loop

            '制限時間のカウントダウン処理
            frames_to_sec = frames_to_sec - 1
            ' Every 60 frames one second passes. vTime stops at 0 while frames_to_sec restarts at 60.
            If frames_to_sec <= 0 Then
                ' With 180 s at the start, the display reaches 0 after 10800 frames and then stays
                ' at 0 while the frame count keeps restarting.
                vTime = vTime - 1
                If vTime <= 0 Then
                    vTime = 0
                End If
                frames_to_sec = 60
                level_up_time = level_up_time - 1
                ' Every 30 seconds level_s falls by 5: 50, 45, 40, and so on. After 270 s it rests
                ' at 5, and the clamp keeps it there.
                If level_up_time <= 0 Then
                    level_up_time = DIFF_UP '次の上昇までのレベル上げ時間数値を戻す
                    ' The countdown restarts from 5 frames less each time, down to 5.
                    level_s = level_s - 5 'レベル上げ
                    If level_s <= 5 Then
                        level_s = 5
                    End If
                End If
            End If
        Loop

    End Sub

    'ゲームの終了処理
    Sub GameEnd()

        'DXライブラリの後処理
        EEnd()
        'スタートアップ画面を閉じてアプリケーションを終える
        frmStartup.Close()
    End Sub

    ''' <summary>
    ''' Redraws the title and both scores each frame until PAD_INPUT_10 is seen. A closed window or
    ''' Escape sets vExit = -1 first. The BGM is loaded after the loop on every pass, because
    ''' OverProc deletes it after each round.
    ''' </summary>
    Sub Title()
        Do
            EClear()

            'タイトル
            EDraw(SCREEN_X, SCREEN_Y, vHndTitle, 0)

            'SCOREの表示
            EWrite(5, 60, "SCORE", GetColor(255, 0, 0))
            EWrite(69, 60, Str(vScore), GetColor(255, 255, 255))
            'HISCOREの表示
            EWrite(455, 60, "HI-SCORE", GetColor(255, 0, 0))
            EWrite(535, 60, Str(vHiscore), GetColor(255, 255, 255))

            EFlip()

            '「ENTER KEY」が押されたら抜ける
            If PAD_INPUT_10 <> (GetJoypadInputState(DX_INPUT_KEY_PAD1) And PAD_INPUT_10) Then
                ' ProcessMessage returns -1 once the window has been closed, which is treated the
                ' same as Escape.
                If ProcessMessage() = -1 Then
                    vExit = -1
                    Exit Do
                End If
                If EInKey(KEY_INPUT_ESCAPE) = 1 Then
                    vExit = -1
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        'BGM「Expenditure」をロード
        vSHndBGM = EMLoad("m\the-expendables.MP3")

    End Sub

    'インフォメーション表示
    Sub WriteInfo()

        'SCOREの表示
        EWrite(5, 60, "SCORE", GetColor(255, 0, 0))
        EWrite(69, 60, Str(vScore), GetColor(255, 255, 255))
        'HPの表示
        EWrite(468, 60, "HP:", GetColor(255, 0, 0))
        DxLibDLL.DX.DrawBox(500, 60, 600, 75, GetColor(0, 0, 255), 1)
        Dim iHP As Integer
        If Not oKaren Is Nothing Then
            ' The red bar grows as GetHP falls below HP_MAX: with GetHP() = 20, (25 - 20) / 25 *
            ' 100 = 20 px of the 100 px box. With no Karen the bar is full at 100.
            iHP = (HP_MAX - oKaren.GetHP()) / HP_MAX * 100
        Else
            iHP = 100
        End If
        DxLibDLL.DX.DrawBox(500, 60, 500 + iHP, 75, GetColor(255, 0, 0), 1)
        'TIMEの表示
        EWrite(5, 405, "TIME:", GetColor(255, 0, 0))
        If vTime <= 0 Then
            EWrite(53, 405, "BOSS!", GetColor(255, 255, 255))
        Else
            EWrite(53, 405, Str(vTime), GetColor(255, 255, 255))
        End If
    End Sub

    'ゲーム終了処理
    Sub OverProc()
        'BGMストップ
        EMStop(vSHndBGM)
        ' The sound memory is freed, so Title must reload vSHndBGM before the next round can play
        ' it.
        DeleteSoundMem(vSHndBGM)
        'オブジェクトクリア
        ObjectClear()
    End Sub

    'ゲームクリア
    Sub GameClear()
        Dim s As String
        Dim iX As Integer
        Dim iY As Integer
        Dim iWidth As Integer
        Dim iLen As Integer

        '明るくする
        SetDrawBright(255, 255, 255)

        ' With vSaveHP = 20 the bonus is 2000 points, added once before the hi-score check so it
        ' can set a new record.
        Dim Bonus As Integer = vSaveHP * 100
        vScore = vScore + Bonus 'ボーナスカウント

        'ハイスコアの更新
        UpdateHiscore()
        EClear()
        EDraw(SCREEN_X, SCREEN_Y, vHndClear, 0)

        WriteInfo()  'インフォメーション表示

        s = "BONUS " & Str(vSaveHP) & "x" & " 100 = " & Bonus & "pts"
        iLen = strlenDx(s)
        iWidth = GetDrawStringWidth(s, iLen)
        ' Centers the text on x = 320: a string 200 px wide starts at 320 - 100 = 220.
        iX = 320 - iWidth / 2
        iY = 240
        EWrite(iX, iY + 80, s, GetColor(0, 0, 0))

        s = "TOTAL SCORE:" & Str(vScore)
        iLen = strlenDx(s)
        iWidth = GetDrawStringWidth(s, iLen)
        iX = 320 - iWidth / 2
        iY = 240
        EWrite(iX, iY + 130, s, GetColor(0, 0, 0))

        EFlip()
        EWait(3000)
    End Sub

    'ゲームオーバー
    Sub GameOver()
        '明るくする
        SetDrawBright(255, 255, 255)

        EClear()
        EDraw(SCREEN_X, SCREEN_Y, vHndOver, 0)

        WriteInfo()  'インフォメーション表示

        EFlip()
        EWait(3000)
    End Sub

    'ハイスコアの更新
    Sub UpdateHiscore()
        ' Using >= means a tie also copies the score, which leaves the value unchanged.
        If vScore >= vHiscore Then
            vHiscore = vScore
        End If
    End Sub

    'オブジェクトクリア
    Sub ObjectClear()
        Dim i As Integer
        'エネミー
        For i = 0 To ENEMIES_MAX - 1
            oEnemy(i) = Nothing
        Next

        'エネミーの弾のオブジェクト用変数
        For i = 0 To BALLETS_MAX - 1
            oBallet(i) = Nothing
        Next

        'ショットオブジェクト用変数
        For i = 0 To SHOTS_MAX - 1
            oShot(i) = Nothing
        Next

    End Sub
End Module

''' <summary>
''' A player bullet built on Chara. Its velocity is fixed at creation, and the owning loop deletes
''' it once GetOut returns 1.
''' </summary>
Public Class Shot
    Inherits Chara

    ''' <summary>
    ''' Angle given to the constructor. It is used only to derive fVX and fVY.
    ''' </summary>
    Private fAngle As Double
    Private fVX As Double
    Private fVY As Double
    ''' <summary>
    ''' Set to 1 when the shot crosses the play-area edge and never set back to 0, so a shot stays
    ''' out once it has left.
    ''' </summary>
    Private fOut As Integer

    '指定された座標にオブジェクト生成
    Public Sub New(ByVal pX As Integer, ByVal pY As Integer, ByVal pAngle As Integer)
        'プレイヤーと同じ座標に
        SetXY(pX, pY)
        'サイズ
        SetSize(10, 5)
        '角度
        fAngle = pAngle
        'まだ消えない
        fOut = 0
        '移動力を計算
        SetMovePower()
    End Sub

    '動作
    Public Sub MoveEx()
        ' Moves by the fixed velocity first, then tests the new position, so the test always sees
        ' this frame's position.
        Move(fVX, fVY)

        Dim iX As Integer
        Dim iY As Integer
        Dim iW As Integer
        Dim iH As Integer

        iX = GetX()
        iY = GetY()
        iW = GetW()
        iH = GetH()

        ' Any edge outside the area counts: with width 10, x = 631 gives 641 > 640, so the shot is
        ' out. On y the area runs from 80 to 400 (SCREEN_Y + SCREEN_H), checked against y and y +
        ' 5.
        If iX < SCREEN_X Or iX + iW > SCREEN_X + SCREEN_W Then fOut = 1
        If iY < SCREEN_Y Or iY + iH > SCREEN_Y + SCREEN_H Then fOut = 1
    End Sub

    '描画
    Public Sub DrawEx()
        Draw(vHndShot)
    End Sub

    '画面外に行ったか確認
    Public Function GetOut() As Integer
        GetOut = fOut
    End Function

    ' 角度から移動力を計算して設定するプロシジャ
    Public Sub SetMovePower()
        Dim fRad As Double
        ' Speed is always SHOT_SPD, split by cosine and sine: if Radian returns 0, the velocity is
        ' (6, 0), and for π it is (-6, about 0).
        fRad = Radian(fAngle)
        ' fVXを求める
        fVX = SHOT_SPD * Math.Cos(fRad)
        ' fVYを求める
        fVY = SHOT_SPD * Math.Sin(fRad)
    End Sub
End Class
