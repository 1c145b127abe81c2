' Reads connection strings from the application configuration and flips an OleDb connection
' between open and closed.
Imports System.Configuration
Imports System.Data.OleDb

Public Class DataAccess
    Public Shared Function GetConnectionString(conName As String) As String
        ' A null or empty name falls back to the "CountyDB" entry.
        If Not String.IsNullOrEmpty(conName) Then

            Return ConfigurationManager.ConnectionStrings(conName).ConnectionString
        Else

            Return ConfigurationManager.ConnectionStrings("CountyDB").ConnectionString
        End If
    End Function
    Public Shared Sub HandleConnection(conn As OleDbConnection)
        With conn
            ' An open connection is closed and a closed one opened; any other state is closed and
            ' then reopened.
            Select Case .State
                Case ConnectionState.Open : .Close()
                Case ConnectionState.Closed : .Open()
                Case Else
                    .Close()
                    .Open()
            End Select
        End With
    End Sub
End Class
