' Stand-in for the Borland.Vcl lists (TList, TObjectList) that the TatukGIS Developer Kernel hands
' out as its Items and Fields lists.

Namespace Borland.Vcl

    ''' <summary>A read-only, index-based list of objects.</summary>
    Public Class TList
        Friend ReadOnly Lista As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Public ReadOnly Property Items(index As Integer) As Object
            Get
                Return Lista(index)
            End Get
        End Property
    End Class

    Public Class TObjectList
        Inherits TList
    End Class

End Namespace
