''' <summary>
''' Progress window whose write-only ProgressMsg puts the text in Label1 and repaints it at once, so
''' the text shows while the caller keeps working.
''' </summary>
Public Class Form2

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    '読み込みの進み具合を ■ の数で表示する
    Public WriteOnly Property ProgressMsg() As String
        Set(ByVal Value As String)
            Label1.Text = Value
            Label1.Refresh()
        End Set
    End Property

End Class
