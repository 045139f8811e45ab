Imports System.Web.UI.WebControls

Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Mono's HtmlSelect empties its options whenever it is data-bound, even with no data source, so every
    ''' select in a repeater's template lost the options written in the markup. web.config maps the page's selects to
    ''' this one, which keeps them where nothing is bound to it, as .NET's HtmlSelect does.</summary>
    Public Class MonoHtmlSelect
        Inherits HtmlControls.HtmlSelect

        Protected Overrides Sub OnDataBinding(ByVal e As EventArgs)
            Dim parsed() As ListItem = Nothing
            If DataSource Is Nothing AndAlso DataSourceID = "" Then parsed = Items.Cast(Of ListItem).ToArray()
            MyBase.OnDataBinding(e)
            If parsed IsNot Nothing Then Items.AddRange(parsed)
        End Sub

    End Class

End Namespace
