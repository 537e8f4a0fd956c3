<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStartup
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnWindow = New System.Windows.Forms.Button()
        Me.btnFullScreen = New System.Windows.Forms.Button()
        Me.chkHimei = New System.Windows.Forms.CheckBox()
        Me.chkAtari = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnWindow
        '
        Me.btnWindow.Location = New System.Drawing.Point(120, 12)
        Me.btnWindow.Name = "btnWindow"
        Me.btnWindow.Size = New System.Drawing.Size(75, 23)
        Me.btnWindow.TabIndex = 0
        Me.btnWindow.Text = "ウィンドウ"
        Me.btnWindow.UseVisualStyleBackColor = True
        '
        'btnFullScreen
        '
        Me.btnFullScreen.Location = New System.Drawing.Point(120, 52)
        Me.btnFullScreen.Name = "btnFullScreen"
        Me.btnFullScreen.Size = New System.Drawing.Size(75, 23)
        Me.btnFullScreen.TabIndex = 1
        Me.btnFullScreen.Text = "フルスクリーン"
        Me.btnFullScreen.UseVisualStyleBackColor = True
        '
        'chkHimei
        '
        Me.chkHimei.AutoSize = True
        Me.chkHimei.Location = New System.Drawing.Point(120, 93)
        Me.chkHimei.Name = "chkHimei"
        Me.chkHimei.Size = New System.Drawing.Size(70, 16)
        Me.chkHimei.TabIndex = 2
        Me.chkHimei.Text = "敵の悲鳴"
        Me.chkHimei.UseVisualStyleBackColor = True
        '
        'chkAtari
        '
        Me.chkAtari.AutoSize = True
        Me.chkAtari.Location = New System.Drawing.Point(120, 124)
        Me.chkAtari.Name = "chkAtari"
        Me.chkAtari.Size = New System.Drawing.Size(101, 16)
        Me.chkAtari.TabIndex = 3
        Me.chkAtari.Text = "当たり判定表示"
        Me.chkAtari.UseVisualStyleBackColor = True
        '
        'frmStartup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(318, 152)
        Me.Controls.Add(Me.chkAtari)
        Me.Controls.Add(Me.chkHimei)
        Me.Controls.Add(Me.btnFullScreen)
        Me.Controls.Add(Me.btnWindow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStartup"
        Me.Text = "撃ちまくれ！カレンさん！スタートアップ"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnWindow As Button
    Friend WithEvents btnFullScreen As Button
    Friend WithEvents chkHimei As CheckBox
    Friend WithEvents chkAtari As CheckBox
End Class
