' Holds server settings and deep-copies them: Clone builds a new collection and adds each
' element's Clone, so the copy holds separate ServerSetting objects with their own interface
' arrays.
Namespace Entity
    Public Class ServerSettingCollection
        Inherits VALRIVIA.Framework.Collections.GenericCollection(Of ServerSetting)
        Implements ICloneable

        Public Function Clone() As ServerSettingCollection

            Return CType(Me.CloneableClone, ServerSettingCollection)

        End Function
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            Dim ret As New ServerSettingCollection

            ' コレクション内の要素を反復処理します。
            For Each os As ServerSetting In Me
                ' 要素をディープコピーします。
                ret.Add(os.Clone())
            Next

            Return ret

        End Function
    End Class
End Namespace
