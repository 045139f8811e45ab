Imports System.Web.Script.Serialization
Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>Insurance/Relations.ashx: the relations, as the page's relation pick list reads them (value: code, label: name).</summary>
    Public Class RelationHandler
        Implements IHttpHandler

        ''' <summary>
        ''' Each row becomes an object with value and label, and the result is written as one JSON
        ''' array ordered by relation name. An empty RELATION table gives "[]".
        ''' </summary>
        Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
            Dim dt As DataTable = GetDataTable("SELECT RE_CODE, REC_DESC FROM RELATION ORDER BY REC_DESC")
            context.Response.ContentType = "application/json"
            context.Response.Write(New JavaScriptSerializer().Serialize(
                dt.Rows.Cast(Of DataRow).Select(Function(r) New With {.value = r("RE_CODE"), .label = r("REC_DESC")})))
        End Sub

        ''' <summary>
        ''' True lets one instance serve many requests, since the handler keeps no state between
        ''' calls.
        ''' </summary>
        Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
