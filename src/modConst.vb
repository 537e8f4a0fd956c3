Module modConst
    '共通の定数などが書かれるモジュール
    Public Const C_LEFT = 0             '左を向く
    Public Const C_RIGHT = 1            '右を向く
    Public Const SCREEN_X = 0           'スクリーンの原点
    Public Const SCREEN_Y = 80           'スクリーンの原点
    Public Const SCREEN_W = 640         'スクリーン幅
    Public Const SCREEN_H = 320         'スクリーン高さ
    Public Const KAREN_SPD = 4          'カレンスピード
    Public Const RICK_SPD = 2           'リック・デッカードスピード
    Public Const SHOT_SPD = 6           'ショットスピード
    Public Const SHOTS_MAX = 100        'ショットの最大数
    Public Const RAPID_SPD = 10         '連射速度
    Public Const ENEMIES_MAX = 100      '敵の最大数    
    Public Const ZAKO_POP = 50          'エネミーポップ率
    Public Const BOMBS_MAX = 100        '爆撃数の最大数
    Public Const BALLETS_MAX = 100      '敵の弾の最大数
    Public Const BALLET_SPD = 4         '敵の弾のスピード
    Public Const DIFF_UP = 30           '難易度上げ
    Public Const HP_MAX = 25            'カレンの体力
End Module
