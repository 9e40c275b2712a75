Namespace Entity
    ''' <summary>追加モデルクラス</summary>
    Public Class AdditionalModel

        ''' <summary>
        ''' 追加モデルファイルのパスを取得又は設定します
        ''' </summary>
        Public Property Path As String

        ''' <summary>
        ''' 指定変抜き周波数を取得又は設定します
        ''' </summary>
        Public Property Frequency As Integer

        ''' <summary>
        ''' 追加モデル決定後の客先記入欄を取得又は設定します
        ''' </summary>
        Public Property Customer As String

    End Class

End Namespace
