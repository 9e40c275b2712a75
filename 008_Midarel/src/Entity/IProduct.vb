Namespace Entity
    ''' <summary>
    ''' A catalog item that has a product name. The implementing catalog classes share only Name;
    ''' their other members (No, Metafile) are their own.
    ''' </summary>
    Public Interface IProduct

        ''' <summary>製品名を取得または設定します。</summary>
        Property Name() As String

    End Interface
End Namespace
