Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public Class AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' The request's database connection (connection string "Travel_System_Centralized" of
    ''' web.config). Values set in Params go with every statement that names them (@name).
    ''' </summary>
    Public Class cConnection
        Implements IDisposable

        Public Conn As SqlConnection
        Public ReadOnly Params As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private m_TempReader As SqlDataReader
        Private m_TempConn As SqlConnection

        Public Sub New()
            Conn = Open()
        End Sub

        Private Shared Function Open() As SqlConnection
            Dim c As New SqlConnection(ConfigurationManager.ConnectionStrings("Travel_System_Centralized").ConnectionString)
            c.Open()
            Return c
        End Function

        Public Function GetCommand(ByVal sql As String, Optional ByVal onConn As SqlConnection = Nothing) As SqlCommand
            Dim cmd As New SqlCommand(sql, If(onConn, Conn))
            For Each m As Match In Regex.Matches(sql, "@\w+")
                If Params.ContainsKey(m.Value) AndAlso Not cmd.Parameters.Contains(m.Value) Then
                    cmd.Parameters.AddWithValue(m.Value, If(Params(m.Value), DBNull.Value))
                End If
            Next
            Return cmd
        End Function

        ' A reader on the main connection; the caller closes it
        Public Function GetDataReader(ByVal sql As String) As SqlDataReader
            Return GetCommand(sql).ExecuteReader()
        End Function

        ' A short-lived reader on a connection of its own, so that it can be open beside the main
        ' reader; CloseTempDataReader closes both
        Public Function GetTempDataReader(ByVal sql As String) As SqlDataReader
            CloseTempDataReader()
            m_TempConn = Open()
            m_TempReader = GetCommand(sql, m_TempConn).ExecuteReader()
            Return m_TempReader
        End Function

        Public Sub CloseTempDataReader()
            If m_TempReader IsNot Nothing Then m_TempReader.Close()
            If m_TempConn IsNot Nothing Then m_TempConn.Close()
            m_TempReader = Nothing
            m_TempConn = Nothing
        End Sub

        Public Function ExecuteScalar(ByVal sql As String) As Object
            Return GetCommand(sql).ExecuteScalar()
        End Function

        Public Function Execute(ByVal sql As String) As Integer
            Return GetCommand(sql).ExecuteNonQuery()
        End Function

        ' The current row of a reader as column name -> value
        Public Function GetRow(ByVal dr As SqlDataReader) As System.Collections.Specialized.OrderedDictionary
            Dim row As New System.Collections.Specialized.OrderedDictionary
            For i As Integer = 0 To dr.FieldCount - 1
                row(dr.GetName(i)) = dr.GetValue(i)
            Next
            Return row
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseTempDataReader()
            If Conn IsNot Nothing Then Conn.Close()
        End Sub
    End Class
End Class
