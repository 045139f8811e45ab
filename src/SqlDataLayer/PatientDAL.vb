Namespace Cylaza.Mediware.CAS.SqlDataLayer

    ''' <summary>The patients' data layer; the page only creates it, patients are read through InsuranceBLL.GetPatient.</summary>
    Public Class PatientDAL
    End Class

End Namespace
