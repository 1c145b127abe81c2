' Sends a dictionary as an indented JSON body in an HTTP POST to the URL given at construction,
' and prints the server's reply to the console. postData returns True once the upload comes back.
' If anything throws, it prints the exception message and returns False. The WebClient is disposed
' on both paths.
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

Public Class JsonPost
    Private urlToPost As String = ""

    Public Sub New(ByVal urlToPost As String)
        Me.urlToPost = urlToPost
    End Sub

#Region "Post Via Json"
    Public Function postData(ByVal dictData As Dictionary(Of String, Object)) As Boolean
        Dim wc As New WebClient()
        Try
            Dim response As Byte()
            Dim responseStr As String
            Dim postBytes As Byte()

            wc.Headers("content-type") = "application/json"
            ' JSON goes as UTF-8, whatever the system code page.
            postBytes = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(dictData, Formatting.Indented))
            response = wc.UploadData(urlToPost, "post", postBytes)
            responseStr = Encoding.[Default].GetString(response)
            Console.WriteLine(responseStr)
            wc.Dispose()
            Return True
        Catch ex As Exception
            wc.Dispose()
            Console.WriteLine(ex.Message)
        End Try
        ' Reached only when the Try block threw.
        Return False
    End Function
#End Region

End Class
