Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>The insurance registrations that the pharmacy and the hospital screens select from.</summary>
    Public Class PharmacyBLL

        ''' <summary>The registrations of hospital mhCode, narrowed to the patient and the unique number where they are given.</summary>
        Public Function GetInsuranceList(ByVal ptNo As String, ByVal mhCode As String, ByVal uniqueNo As String, ByVal arg4 As String, ByVal arg5 As String, ByVal arg6 As String) As DataTable
            ' Each filter falls back to '' when Nothing is passed. The "(@x = '' OR ...)" form
            ' switches an empty filter off, so an empty ptNo lists every registration of the
            ' hospital. The hospital filter always applies. stat becomes 'Expired' once IND_PTO is
            ' before today, and the NULL columns only fill out the result's columns.
            Return GetDataTable(
                "SELECT s.INS_SLNO, NULL AS TPA_NAME, NULL AS SC_CODE, NULL AS scc_desc, NULL AS cu_code, NULL AS cuc_name," &
                " s.IN_CODE, i.INC_DESC, s.PO_CODE, p.POC_NAME, s.INS_POLICYNO, to_char(s.IND_PTO, 'DD/MM/YYYY') AS IND_PTO," &
                " CASE WHEN s.IND_PTO < current_date THEN 'Expired' ELSE 'Active' END AS stat" &
                " FROM INSURANCE_REG s JOIN INSURANCE i ON i.IN_CODE = s.IN_CODE JOIN POLICY p ON p.PO_CODE = s.PO_CODE" &
                " WHERE s.MH_CODE = @mh AND (@pt = '' OR s.PT_NO = @pt) AND (@uq = '' OR s.INC_INSUNIQUE = @uq) ORDER BY s.INS_SLNO",
                "mh", If(mhCode, ""), "pt", If(ptNo, ""), "uq", If(uniqueNo, ""))
        End Function

        ''' <summary>
        ''' Sorted by name for the insurance select, whose value is IN_CODE.
        ''' </summary>
        Public Function GetInsuranceCompanyList() As DataTable
            Return GetDataTable("SELECT IN_CODE, INC_DESC FROM INSURANCE ORDER BY INC_DESC")
        End Function

        ''' <summary>
        ''' Sorted by name for the policy select, whose value is PO_CODE.
        ''' </summary>
        Public Function GetPolicyList() As DataTable
            Return GetDataTable("SELECT PO_CODE, POC_NAME FROM POLICY ORDER BY POC_NAME")
        End Function

        ''' <summary>Registers an insurance of hospital mhCode under uniqueNo; returns its INS_SLNO, or Nothing on failure.</summary>
        Public Function InsertInsuranceRegistration(ByVal uniqueNo As String, ByVal mhCode As String, ByVal inCode As String, ByVal poCode As String,
                                                    ByVal policyNo As String, ByVal validFrom As Date, ByVal validTo As Date) As Object
            ' Returns the new INS_SLNO from RETURNING. The Using block closes the connection on
            ' success and on failure alike.
            Try
                Using cn As Npgsql.NpgsqlConnection = OpenConnection()
                    Return NewCommand(cn, "INSERT INTO INSURANCE_REG (INC_INSUNIQUE, MH_CODE, IN_CODE, PO_CODE, INS_POLICYNO, IND_PFROM, IND_PTO)" &
                                      " VALUES (@uq, @mh, @in, @po, @policy, @from, @to) RETURNING INS_SLNO",
                                      "uq", uniqueNo, "mh", mhCode, "in", inCode, "po", poCode, "policy", policyNo,
                                      "from", validFrom, "to", validTo).ExecuteScalar()
                End Using
            Catch ex As Exception
                ' Failures are logged and reported as Nothing, which AddInsuranceRegistration
                ' checks with IsNothing to show its error.
                Call New Core.GenFunction().AddToLogFile("Method : InsertInsuranceRegistration , Exception: " & ex.Message, ex, "", "")
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
