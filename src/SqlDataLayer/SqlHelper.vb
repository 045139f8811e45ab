Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.SqlDataLayer

    ''' <summary>Opens connections to the hospital database named in web.config and reads tables with parameters.</summary>
    Public Module SqlHelper

        Public Function OpenConnection() As NpgsqlConnection
            Dim cn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("HospitalDB").ConnectionString)
            cn.Open()
            Return cn
        End Function

        ''' <summary>Builds a command; parameters are given as name, value pairs (Nothing is stored as NULL).</summary>
        Public Function NewCommand(ByVal cn As NpgsqlConnection, ByVal sql As String, ByVal ParamArray parameters() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, cn)
            For i As Integer = 0 To parameters.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(parameters(i)), If(parameters(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Function GetDataTable(ByVal sql As String, ByVal ParamArray parameters() As Object) As DataTable
            Dim dt As New DataTable
            Using cn As NpgsqlConnection = OpenConnection()
                Using da As New NpgsqlDataAdapter(NewCommand(cn, sql, parameters))
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

    End Module

End Namespace
