Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>A hospital insurance as the page saves it; HIC_SLNO is empty for a new one.</summary>
    Public Class InsuranceHospitalDto
        Public Property HIC_SLNO As String
        Public Property INSSLNO As String
        Public Property INSUNIQUE As String
        Public Property HIC_POLICYNO As String
        Public Property HIC_BENEFICIARY As String
        Public Property HIC_ADD1 As String
        Public Property HIC_ADD2 As String
        Public Property HIC_ADD3 As String
        Public Property HIC_ADD4 As String
        Public Property HIC_PHONE As String
        Public Property HIN_PREMIUM As Decimal
        Public Property HIN_MAXLIMIT As Decimal
        Public Property US_CODE As String
        Public Property MH_CODE As String
        Public Property HIC_CANCEL As String
        Public Property HIC_REMARKS As String
        Public Property HospInsDetails As New List(Of InsuranceHospitalDetailDto)
    End Class

    ''' <summary>A covered member of a hospital insurance; INS_DELETE is "1" for a member to remove.</summary>
    Public Class InsuranceHospitalDetailDto
        Public Property INS_SLNO As String
        Public Property HDN_SLNO As String
        Public Property PT_NO As String
        Public Property HDC_MEMBERNAME As String
        Public Property HDC_DEPENDENT As String
        Public Property HDC_GENDER As String
        Public Property RE_CODE As String
        Public Property HDC_CANCEL As String
        Public Property MH_CODE As String
        Public Property HDD_DOB As Date
        Public Property INS_DELETE As String
    End Class

    ''' <summary>The settings of the signed-in hospital.</summary>
    Public Class HospitalSettingsDto
        Public Property HospitalDecimal As Integer
    End Class

End Namespace
