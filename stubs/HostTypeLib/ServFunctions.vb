' Stand-in for the host's ServFunctions library: reads and sets the values of a params object.
Imports Mellaria.GARVEREN.GARVERENParamsTypeLib

Namespace ServFunctions
    Public NotInheritable Class GARVERENServFunctions
        Public Shared Property ParamsValue(Params As ISAFParams, Name As String, Optional Attribute As String = "") As Object
            Get
                Return Params.Value(Name, Attribute)
            End Get
            Set(value As Object)
                Params.Value(Name, Attribute) = value
            End Set
        End Property
    End Class
End Namespace
