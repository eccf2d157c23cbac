Namespace Cylaza.Sysatro.CAS.Domain

    Public Class EMRItemBLL
        ''' <summary>The complaints (COMPEXAMTYPE 1) and examinations (10) of the consultation.</summary>
        Public Function LoadCompExam(opnKey As Long, ParamArray options() As Object) As DataTable
            Return Db.Query("SELECT * FROM emr_comp_exam WHERE opn_key = @p0 ORDER BY sort_order", opnKey)
        End Function
    End Class

End Namespace
