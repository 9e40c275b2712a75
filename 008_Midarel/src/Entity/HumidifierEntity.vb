' Defines humidifier product records and a typed collection of them. Each HumidifierEntity carries
' a number, name, image and metafile, plus its own list of capacity-rank strings, created in the
' constructor and exposed read-only so it is filled in place. Cloning an entity copies the rank
' strings into the clone's own list, and cloning the collection clones each entity, so no list or
' entity is shared with the source. Ordering uses No alone, while equality compares every field,
' including the rank list in order.
Namespace Entity
    Public Class HumidifierCollection
        Inherits VALRIVIA.Framework.Collections.GenericCollection(Of HumidifierEntity)
        Implements ICloneable

        Public Sub New()
            MyBase.new()
        End Sub
        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub
        Public Sub New(ByVal collection As System.Collections.Generic.IEnumerable(Of HumidifierEntity))
            MyBase.New(collection)
        End Sub


        Public Shadows Function Clone() As HumidifierCollection
            Return DirectCast(Me.CloneableClone, HumidifierCollection)
        End Function
        ''' <summary>
        ''' Builds a new collection and clones each entity into it, keeping item order.
        ''' </summary>
        Private Function Clone1() As Object Implements ICloneable.Clone
            Dim result As New HumidifierCollection()
            For Each item As HumidifierEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function
    End Class


    Public Class HumidifierEntity
        Implements ICloneable, IComparable, IComparable(Of HumidifierEntity), IEquatable(Of HumidifierEntity), IProduct

        Private _no As Integer
        Private _name As String = String.Empty
        Private _image As String = String.Empty
        Private _metafile As String = String.Empty
        ''' <summary>
        ''' Assigned once in the constructor and only read afterwards, so every instance owns a
        ''' separate list.
        ''' </summary>
        Private _capacityRank As List(Of String)

        <System.Xml.Serialization.XmlAttribute()>
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        Public Property Name() As String Implements IProduct.Name
            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                Me._name = value
            End Set
        End Property
        Public Property Image() As String
            Get
                Return _image
            End Get
            Set(ByVal value As String)
                Me._image = value
            End Set
        End Property
        Public Property Metafile() As String
            Get
                Return _metafile
            End Get
            Set(ByVal value As String)
                _metafile = value
            End Set
        End Property

        Public ReadOnly Property CapacityRank() As List(Of String)
            Get
                Return Me._capacityRank
            End Get
        End Property


        Public Sub New()
            Me._capacityRank = New List(Of String)
        End Sub


        Public Shadows Function Clone() As HumidifierEntity
            Return DirectCast(Me.Clone1(), HumidifierEntity)
        End Function
        ''' <summary>
        ''' Adds each rank to the clone's own list instead of assigning this list, so adding a rank
        ''' to the clone leaves the source's ranks unchanged.
        ''' </summary>
        Private Function Clone1() As Object Implements ICloneable.Clone
            Dim result As New HumidifierEntity

            With result
                .No = Me.No
                .Name = Me.Name
                .Image = Me.Image
                .Metafile = Me.Metafile

                For Each item As String In Me.CapacityRank
                    .CapacityRank.Add(item)
                Next
            End With

            Return result
        End Function
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' Nothing fails the TypeOf test as well and raises ArgumentException.
            If Not TypeOf obj Is HumidifierEntity Then
                Throw New ArgumentException("obj")
            End If
            Return Me.CompareTo(DirectCast(obj, HumidifierEntity))
        End Function
        Public Function CompareTo(ByVal other As HumidifierEntity) As Integer Implements IComparable(Of HumidifierEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Orders by No only: 5 against 2 gives 3, so 2 sorts first.
            Return Me.No - other.No
        End Function
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If Not TypeOf obj Is HumidifierEntity Then
                Return False
            End If

            Return Me.Equals(DirectCast(obj, HumidifierEntity))
        End Function
        Public Overloads Function Equals(ByVal other As HumidifierEntity) As Boolean Implements IEquatable(Of HumidifierEntity).Equals
            If other Is Nothing Then
                Return False
            End If

            ' SequenceEqual is order-sensitive, so ranks A then B against B then A make two
            ' entities unequal even when every other field matches.
            Return Me.No.Equals(other.No) And _
                   Me.Name.Equals(other.Name) And _
                   Me.Image.Equals(other.Image) And _
                   Me.Metafile.Equals(other.Metafile) And _
                   Me.CapacityRank.SequenceEqual(other.CapacityRank)
        End Function
        Public Overrides Function GetHashCode() As Integer
            ' Uses the rank count rather than the ranks themselves. This stays consistent with
            ' Equals, because equal sequences always have the same count.
            Return Me.No.GetHashCode() And _
                   Me.Name.GetHashCode() And _
                   Me.Image.GetHashCode() And _
                   Me.Metafile.GetHashCode() And _
                   Me.CapacityRank.Count.GetHashCode
        End Function
        Public Shared Operator =(ByVal x As HumidifierEntity, ByVal y As HumidifierEntity) As Boolean
            ' ReferenceEquals avoids re-entering this operator. Nothing equals only Nothing;
            ' otherwise Equals decides.
            If Object.ReferenceEquals(x, Nothing) Then
                Return Object.ReferenceEquals(y, Nothing)
            Else
                Return x.Equals(y)
            End If
        End Operator
        Public Shared Operator <>(ByVal x As HumidifierEntity, ByVal y As HumidifierEntity) As Boolean
            Return Not (x = y)
        End Operator
    End Class
End Namespace
