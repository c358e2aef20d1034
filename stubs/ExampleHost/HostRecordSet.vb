' The example host's record set over rows of its DataSet; a field that is no column of the rows is the
' record set of the table of that name, so a record set of no rows serves as the document object.
Imports Mellaria.GARVEREN.GARVERENTypeLibNET

Public Class HostRecordSet
    Implements ISAFObject
    Private ReadOnly mConnect As HostConnect
    Private ReadOnly mRows As DataRow()
    Private mPosition As Integer

    Public Sub New(connect As HostConnect, rows As DataRow())
        mConnect = connect
        mRows = rows
    End Sub

    Public ReadOnly Property GARVERENConnect As ISAFConnect Implements ISAFObject.GARVERENConnect
        Get
            Return mConnect
        End Get
    End Property

    ''' <summary>The field of the current row; names match in any case.</summary>
    Public ReadOnly Property Field(Name As String) As Object Implements ISAFObject.Field
        Get
            If Not EOF AndAlso mRows(mPosition).Table.Columns.Contains(Name) Then Return mRows(mPosition)(Name)
            Return New HostRecordSet(mConnect, mConnect.Data.Tables(Name).Select())
        End Get
    End Property

    Public ReadOnly Property EOF As Boolean Implements ISAFObject.EOF
        Get
            Return mPosition >= mRows.Length
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements ISAFObject.Count
        Get
            Return mRows.Length
        End Get
    End Property

    Public Sub FirstRec() Implements ISAFObject.FirstRec
        mPosition = 0
    End Sub

    Public Sub NextRec() Implements ISAFObject.NextRec
        mPosition += 1
    End Sub
End Class
