Namespace Cylaza.Sysatro.CAS.Domain

    Public Class SettingsBLL
        Public Function GetDoctorSettings(doCode As String) As DoctorSettingsDto
            Dim settings As New DoctorSettingsDto
            ' No settings row leaves the defaults; with several rows the last one read wins.
            For Each row As DataRow In Db.Query("SELECT * FROM doctor_settings WHERE do_code = @p0", doCode).Rows
                settings.HidePrescHospitalHead = row("hidepreschospitalhead").ToString()
                settings.DrConsultType = row("drconsulttype").ToString()
                settings.DirectOPDNumber = row("directopdnumber").ToString()
                settings.ToothNoInvgst = row("toothnoinvgst").ToString()
                ' CBool needs a non-NULL column here; a NULL throws InvalidCastException.
                settings.EnableDuplicatePrescription = CBool(row("enableduplicateprescription"))
            Next
            Return settings
        End Function

        ''' <summary>The settings of the hospital the user signed in to (the session's HoCode).</summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim settings As New HospitalSettingsDto
            ' Db.Query turns a missing HoCode (Nothing) into "", which matches no hospital, so
            ' both flags then stay False.
            For Each row As DataRow In Db.Query("SELECT * FROM hospital WHERE ho_code = @p0", HttpContext.Current.Session("HoCode")).Rows
                settings.chkGenericnameonly = CBool(row("chkgenericnameonly"))
                settings.CheckMedGen = CBool(row("checkmedgen"))
            Next
            Return settings
        End Function
    End Class

End Namespace
