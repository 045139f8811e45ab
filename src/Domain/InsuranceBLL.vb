Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>The hospital insurances of the signed-in hospital, their members, and the masters they read.</summary>
    Public Class InsuranceBLL

        ''' <summary>
        ''' Reads the decimal places of the hospital whose code is in the session under "HoCode".
        ''' When no HOSPITAL row matches, HospitalDecimal falls back to 0 rather than failing.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim dt As DataTable = GetDataTable("SELECT MH_DECIMAL FROM HOSPITAL WHERE MH_CODE = @mh",
                                               "mh", CStr(HttpContext.Current.Session("HoCode")))
            Return New HospitalSettingsDto With {.HospitalDecimal = If(dt.Rows.Count = 0, 0, CInt(dt.Rows(0)("MH_DECIMAL")))}
        End Function

        ''' <summary>
        ''' Looks the patient up by exact number. An unknown number yields an empty table, so a
        ''' caller can test Rows.Count to tell whether a patient number is valid.
        ''' </summary>
        Public Function GetPatient(ByVal ptNo As String) As DataTable
            Return GetDataTable("SELECT PT_NO, PTC_NAME FROM PATIENT WHERE PT_NO = @pt", "pt", ptNo)
        End Function

        ''' <summary>
        ''' Both bounds are inclusive and are compared on dates only, because toDate.Date and
        ''' HID_DATE::date both drop the time. Policy and beneficiary are case-insensitive substring
        ''' matches through ILIKE. Nothing or blank text becomes '', and '%' || '' || '%' then
        ''' matches any non-null value. ADDRESS joins only the non-empty address lines: "1 Test
        ''' Street", '', '', '' gives "1 Test Street". STATUS is 'Inactive' only when HIC_CANCEL is
        ''' 'Y'.
        ''' </summary>
        Public Function GetHospInsuranceList(ByVal fromDate As Date, ByVal toDate As Date, ByVal policyNo As String, ByVal beneficiary As String) As DataTable
            Return GetDataTable(
                "SELECT h.HIC_SLNO, h.HID_DATE, m.MHC_DESC, h.HIC_POLICYNO, h.HIC_BENEFICIARY," &
                " concat_ws(', ', NULLIF(h.HIC_ADD1, ''), NULLIF(h.HIC_ADD2, ''), NULLIF(h.HIC_ADD3, ''), NULLIF(h.HIC_ADD4, '')) AS ADDRESS," &
                " CASE h.HIC_CANCEL WHEN 'Y' THEN 'Inactive' ELSE 'Active' END AS STATUS, h.HIN_PREMIUM, h.HIN_MAXLIMIT, h.HIN_USEDAMT" &
                " FROM HOSP_INSURANCE h JOIN HOSPITAL m ON m.MH_CODE = h.MH_CODE" &
                " WHERE h.HID_DATE::date BETWEEN @from AND @to" &
                " AND h.HIC_POLICYNO ILIKE '%' || @policy || '%' AND h.HIC_BENEFICIARY ILIKE '%' || @name || '%'" &
                " ORDER BY h.HIC_SLNO",
                "from", fromDate.Date, "to", toDate.Date, "policy", If(policyNo, "").Trim, "name", If(beneficiary, "").Trim)
        End Function

        ''' <summary>A hospital insurance (slNo is its HIC_SLNO) with one row a member, in the repeater's columns.</summary>
        Public Function GetHospInsuranceDetailList(ByVal slNo As String, ByVal mode As String) As DataTable
            ' The inner join with HOSP_INSURANCE_DETAIL means an insurance with no members returns
            ' no rows at all, header included. Val turns non-numeric slNo text into 0. Members
            ' come out in HDN_SLNO order, with DOB as DD/MM/YYYY text and SlNo, Age, SAVE1 and
            ' DELETE1 filled with constants.
            Return GetDataTable(
                "SELECT h.HIC_SLNO, COALESCE(h.INS_SLNO::text, '') AS INS_SLNO, COALESCE(h.INC_INSUNIQUE, '') AS INC_INSUNIQUE," &
                " h.HID_DATE, h.HIC_POLICYNO, h.HIN_PREMIUM, h.HIN_MAXLIMIT, h.HIN_USEDAMT, h.HIC_CANCEL, h.HIC_BENEFICIARY," &
                " h.HIC_ADD1, h.HIC_ADD2, h.HIC_ADD3, h.HIC_ADD4, h.HIC_MOBILE, h.HIC_REMARKS," &
                " 0 AS SlNo, d.HDN_SLNO, d.PT_NO, d.HDC_MEMBERNAME, d.HDC_GENDER AS Gender, to_char(d.HDD_DOB, 'DD/MM/YYYY') AS DOB, 0 AS Age," &
                " d.HDC_DEPENDENT, d.HDC_DEPENDENT AS DEPENDENT, d.RE_CODE, r.REC_DESC AS RELATION, d.HDC_CANCEL, 1 AS SAVE1, 0 AS DELETE1" &
                " FROM HOSP_INSURANCE h JOIN HOSP_INSURANCE_DETAIL d ON d.HIC_SLNO = h.HIC_SLNO" &
                " LEFT JOIN RELATION r ON r.RE_CODE = d.RE_CODE" &
                " WHERE h.HIC_SLNO = @slno ORDER BY d.HDN_SLNO",
                "slno", CInt(Val(slNo)))
        End Function

        ''' <summary>Stores a new hospital insurance, or updates the one of HIC_SLNO, with its members, in one transaction.
        ''' Returns its HIC_SLNO, or Nothing on failure.</summary>
        Public Function InsertHospInsurance(ByVal dto As InsuranceHospitalDto) As Object
            ' Any exception is logged and turned into Nothing. Because Commit is never reached in
            ' that case, disposing the transaction rolls back the header and every member written
            ' so far.
            Try
                Using cn As NpgsqlConnection = OpenConnection(), tx As NpgsqlTransaction = cn.BeginTransaction()
                    ' Parameters are name, value pairs for NewCommand. An empty INSSLNO or
                    ' INSUNIQUE becomes NULL, and INSSLNO is stored as an integer. slno comes from
                    ' Val: "" gives 0 and "12" gives 12.
                    Dim header() As Object = {"ins", NullIfEmpty(dto.INSSLNO, True), "uq", NullIfEmpty(dto.INSUNIQUE), "policy", dto.HIC_POLICYNO,
                        "name", dto.HIC_BENEFICIARY, "add1", dto.HIC_ADD1, "add2", dto.HIC_ADD2, "add3", dto.HIC_ADD3, "add4", dto.HIC_ADD4,
                        "mobile", dto.HIC_PHONE, "premium", dto.HIN_PREMIUM, "maxlimit", dto.HIN_MAXLIMIT, "cancel", dto.HIC_CANCEL,
                        "remarks", dto.HIC_REMARKS, "mh", dto.MH_CODE, "us", dto.US_CODE, "slno", CInt(Val(dto.HIC_SLNO))}
                    Dim sql As String
                    ' An empty HIC_SLNO marks a new insurance and chooses the INSERT. Any other
                    ' value updates the row with that number.
                    If String.IsNullOrEmpty(dto.HIC_SLNO) Then
                        sql = "INSERT INTO HOSP_INSURANCE (MH_CODE, US_CODE, INS_SLNO, INC_INSUNIQUE, HIC_POLICYNO, HIC_BENEFICIARY, HIC_ADD1, HIC_ADD2, HIC_ADD3, HIC_ADD4," &
                              " HIC_MOBILE, HIN_PREMIUM, HIN_MAXLIMIT, HIC_CANCEL, HIC_REMARKS) VALUES (@mh, @us, @ins, @uq, @policy, @name, @add1, @add2, @add3, @add4," &
                              " @mobile, @premium, @maxlimit, @cancel, @remarks) RETURNING HIC_SLNO"
                    Else
                        sql = "UPDATE HOSP_INSURANCE SET INS_SLNO = @ins, INC_INSUNIQUE = @uq, HIC_POLICYNO = @policy, HIC_BENEFICIARY = @name, HIC_ADD1 = @add1," &
                              " HIC_ADD2 = @add2, HIC_ADD3 = @add3, HIC_ADD4 = @add4, HIC_MOBILE = @mobile, HIN_PREMIUM = @premium, HIN_MAXLIMIT = @maxlimit," &
                              " HIC_CANCEL = @cancel, HIC_REMARKS = @remarks WHERE HIC_SLNO = @slno RETURNING HIC_SLNO"
                    End If
                    ' ExecuteScalar returns the RETURNING HIC_SLNO. When an UPDATE matches no row
                    ' it returns Nothing, so the method leaves before writing members and without
                    ' committing.
                    Dim slNo As Object = NewCommand(cn, sql, header).ExecuteScalar()
                    If slNo Is Nothing Then Return Nothing
                    ' A member whose INS_DELETE has the value 1 is deleted by its HIC_SLNO and
                    ' HDN_SLNO. Every other member is upserted, and PostgreSQL's ON CONFLICT needs
                    ' a unique index on (HIC_SLNO, HDN_SLNO). On conflict MH_CODE keeps its stored
                    ' value.
                    For Each member As InsuranceHospitalDetailDto In dto.HospInsDetails
                        If Val(member.INS_DELETE) = 1 Then
                            sql = "DELETE FROM HOSP_INSURANCE_DETAIL WHERE HIC_SLNO = @slno AND HDN_SLNO = @member"
                        Else
                            sql = "INSERT INTO HOSP_INSURANCE_DETAIL (HIC_SLNO, HDN_SLNO, PT_NO, HDC_MEMBERNAME, HDC_DEPENDENT, HDC_GENDER, HDD_DOB, RE_CODE, HDC_CANCEL, MH_CODE)" &
                                  " VALUES (@slno, @member, @pt, @name, @dependent, @gender, @dob, @relation, @cancel, @mh)" &
                                  " ON CONFLICT (HIC_SLNO, HDN_SLNO) DO UPDATE SET PT_NO = @pt, HDC_MEMBERNAME = @name, HDC_DEPENDENT = @dependent," &
                                  " HDC_GENDER = @gender, HDD_DOB = @dob, RE_CODE = @relation, HDC_CANCEL = @cancel"
                        End If
                        ' slNo is the value returned for the header, so new members attach to a
                        ' newly inserted insurance. An empty HDN_SLNO becomes member 0 through
                        ' Val.
                        NewCommand(cn, sql, "slno", slNo, "member", CInt(Val(member.HDN_SLNO)), "pt", NullIfEmpty(member.PT_NO),
                                   "name", member.HDC_MEMBERNAME, "dependent", member.HDC_DEPENDENT, "gender", member.HDC_GENDER,
                                   "dob", member.HDD_DOB, "relation", NullIfEmpty(member.RE_CODE), "cancel", member.HDC_CANCEL,
                                   "mh", member.MH_CODE).ExecuteNonQuery()
                    Next
                    ' Commits only after the header and all members have been written, so a
                    ' failure on any member keeps the whole save out.
                    tx.Commit()
                    Return slNo
                End Using
            Catch ex As Exception
                ' module1 and module2 are passed empty. The full exception goes to the log file
                ' under the method's name.
                Call New GenFunction().AddToLogFile("Method : InsertHospInsurance , Exception: " & ex.Message, ex, "", "")
                Return Nothing
            End Try
        End Function

        ''' <summary>A hidden field's empty text is stored as NULL; asNumber stores the rest as a number.</summary>
        Private Shared Function NullIfEmpty(ByVal text As String, Optional ByVal asNumber As Boolean = False) As Object
            ' Both Nothing and "" become Nothing, which NewCommand stores as NULL. With asNumber,
            ' "12" becomes the integer 12, while non-numeric text throws an InvalidCastException
            ' that the caller's Try catches.
            If String.IsNullOrEmpty(text) Then Return Nothing
            Return If(asNumber, CObj(CInt(text)), text)
        End Function

    End Class

End Namespace
