Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The conditions of a query: each a field, an operator, a value and the conjunction to the next one.</summary>
    Public Class Criteria
        Private ReadOnly conditions As New List(Of Tuple(Of String, String, Object, String))

        Public Sub Add(field As String, comparison As String, value As Object, conjunction As String)
            conditions.Add(Tuple.Create(field, comparison, value, conjunction))
        End Sub

        Public Sub Clear()
            conditions.Clear()
        End Sub

        ''' <summary>The WHERE clause; each value goes to the end of values and is named @p and its index there.</summary>
        Friend Function ToWhereClause(values As List(Of Object)) As String
            If conditions.Count = 0 Then Return ""
            Dim clause As String = " WHERE"
            For Each condition In conditions
                clause &= $" {condition.Item1} {condition.Item2} @p{values.Count} {condition.Item4}"
                values.Add(condition.Item3)
            Next
            Return clause
        End Function
    End Class

End Namespace
