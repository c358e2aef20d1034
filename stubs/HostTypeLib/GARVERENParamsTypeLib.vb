' Stand-in for the host's GARVERENParamsTypeLib type library: named values with named attributes.
Namespace GARVERENParamsTypeLib
    Public Interface ISAFParams
        ''' <summary>The named value, or with an Attribute, that attribute of it; Nothing where none is set.</summary>
        Property Value(Name As String, Optional Attribute As String = "") As Object
        ''' <summary>The names of the values, in the order they were first set.</summary>
        ReadOnly Property Names As ICollection(Of String)
    End Interface

    Public Class SAFParams
        Implements ISAFParams
        Private ReadOnly mItems As New Dictionary(Of String, Dictionary(Of String, Object))(StringComparer.OrdinalIgnoreCase)

        Public Property Value(Name As String, Optional Attribute As String = "") As Object Implements ISAFParams.Value
            Get
                Dim item As Dictionary(Of String, Object) = Nothing
                Dim result As Object = Nothing
                If mItems.TryGetValue(Name, item) Then item.TryGetValue(Attribute, result)
                Return result
            End Get
            Set(value As Object)
                If Not mItems.ContainsKey(Name) Then mItems(Name) = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                mItems(Name)(Attribute) = value
            End Set
        End Property

        Public ReadOnly Property Names As ICollection(Of String) Implements ISAFParams.Names
            Get
                Return mItems.Keys
            End Get
        End Property
    End Class
End Namespace
