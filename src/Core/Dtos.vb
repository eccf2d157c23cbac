Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>
    ''' Filled by DoctorBLL.Retrieve with each column's ToString, so a NULL column arrives as "";
    ''' the defaults here only matter for a DTO built by hand.
    ''' </summary>
    Public Class DoctorDto
        Public Property Salutation As String = ""
        Public Property DocName As String = ""
        Public Property DocQualification As String = ""
        Public Property Speciality As String = ""
        Public Property DepartmentName As String = ""
        Public Property DocRegNo As String = ""
    End Class

    ''' <summary>One casualty consultation; strings are "" and dates Nothing when empty.</summary>
    Public Class OpConsultDto
        Public Property OpnKey As String = ""
        Public Property PatientNo As String = ""
        Public Property VisitSlNo As String = ""
        Public Property DoctorCode As String = ""
        ''' <summary>
        ''' Left unset, a Date holds Date.MinValue, which equals Nothing in Visual Basic, so
        ''' GenFunction.GetDateString returns "" for it and an empty visit or review date prints
        ''' blank rather than 01/01/0001.
        ''' </summary>
        Public Property VisitDate As Date
        Public Property ReviewDate As Date
        Public Property InsuranceSlNo As String = ""
        Public Property OtherPrescriptionAdvices As String = ""
        Public Property Complaints As String = ""
        Public Property OtherDiagnosis As String = ""
    End Class

    ''' <summary>
    ''' GetInsurancesByInsSlNo returns this with both fields "" when no insurance row matches, so an
    ''' empty member ID or policy number is a normal case.
    ''' </summary>
    Public Class InsuranceDto
        Public Property InsuranceMemberID As String = ""
        Public Property PolicyNumber As String = ""
    End Class

    ''' <summary>
    ''' The four string settings hold the raw column text; EnableDuplicatePrescription stays False
    ''' when the doctor has no settings row.
    ''' </summary>
    Public Class DoctorSettingsDto
        Public Property HidePrescHospitalHead As String = ""
        Public Property DrConsultType As String = ""
        Public Property DirectOPDNumber As String = ""
        Public Property ToothNoInvgst As String = ""
        Public Property EnableDuplicatePrescription As Boolean
    End Class

    ''' <summary>
    ''' Both flags stay False unless a hospital row for the session's HoCode is found.
    ''' </summary>
    Public Class HospitalSettingsDto
        Public Property chkGenericnameonly As Boolean
        Public Property CheckMedGen As Boolean
    End Class

    ''' <summary>Which saved dynamic EMR form to print.</summary>
    Public Class EMRIPDynamicPageGenerationDto
        Public Property EdnType As String = ""
        Public Property IpNo As String = ""
        Public Property OPIP As String = ""
        Public Property VisitSlNo As String = ""
        Public Property DoctorCode As String = ""
        Public Property PtNo As String = ""
        Public Property IcnSlno As String = ""
        Public Property EdnSlno As String = ""
        Public Property DFC_SLNO As String = ""
        Public Property OpnKey As String = ""
        Public Property CModule As String = ""
        Public Property FormAction As String = ""
    End Class

    Public Class EMRItemDto
        ''' <summary>
        ''' GetPeriodType prints the member name, so renaming a member changes the printed text; the
        ''' values count up from Hours = 0, so reordering the members changes their numbers.
        ''' </summary>
        Public Enum PeriodTypes
            Hours
            Days
            Weeks
            Months
            Years
        End Enum
    End Class

    Public Class InvestigationDto
        Public Enum InvestigationType
            All
        End Enum
    End Class

End Namespace
