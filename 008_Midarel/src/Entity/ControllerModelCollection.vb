' Typed list of controller models that adds deep copying: Clone builds a new collection and fills
' it with a clone of each element. Edits to the copied models therefore do not affect the
' originals.
Imports VALRIVIA.Framework.Collections
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' ControllerModelオブジェクトのコレクションを表します。
    ''' </summary>
    Public Class ControllerModelCollection
        Inherits GenericCollection(Of ControllerModel)
        Implements ICloneable

        ''' <summary>
        ''' <see cref="ControllerModelCollection">ControllerModelCollection</see>クラスのインスタンスを初期化します。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of ControllerModel))
            MyBase.New(collection)
        End Sub

        ''' <summary>
        ''' 現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="ControllerModelCollection">ControllerModelCollection</see>のコピーとして新しくインスタンスを作成して返します。</returns>
        ''' <remarks></remarks>
        Public Function Clone() As ControllerModelCollection

            Return DirectCast(Me.CloneableClone, ControllerModelCollection)
        End Function

        ''' <summary>
        ''' インターフェース要素の実装部分。現在のインスタンスのコピーを作成します。
        ''' </summary>
        ''' <returns>現在<see cref="ControllerModelCollection">ControllerModelCollection</see>のコピーとして新しくインスタンスを作成して返します。</returns>
        ''' <remarks></remarks>
        Private Function CloneableClone() As Object Implements ICloneable.Clone

            ' The new collection is built element by element in source order, and an empty source
            ' gives an empty copy.
            Dim collection As New ControllerModelCollection

            For Each value As ControllerModel In Me
                ' Calling each model's typed Clone copies its fields, so the new collection shares
                ' no model instances with this one.
                collection.Add(value.Clone)

            Next

            Return collection
        End Function

    End Class

End Namespace
