Imports System.Net
Imports System.Web.Script.Serialization

Namespace belmemex.util

    ''' <summary>
    ''' The client of the ProcessLayer Web API (009) in web-services mode: the process layer (017)
    ''' hands it the data layer, whose connection token holds the web-services address, and a route
    ''' relative to the API. The API lives on the host "processlayer." + the web-services host (as
    ''' ProcessLayerDef's HttpHelper builds it). Its data routes answer a JSON text as a JSON string;
    ''' the text inside is returned.
    ''' </summary>
    Public Class webAPIInterfaces

        ''' <summary>The only method the callers use: 1 = GET.</summary>
        Public Const METHOD_GET As Integer = 1

        Public Function runAPICall(ByRef pdl As Object, ByVal method As Integer, ByVal relativeUrl As String) As String
            Dim token As ConnectionToken = pdl.connectToken
            Dim baseUrl As String = token.URL.Replace("http://", "http://processlayer.")
            If Not baseUrl.EndsWith("/") Then baseUrl &= "/"

            Using client As New WebClient()
                client.Encoding = System.Text.Encoding.UTF8
                client.Headers.Add(HttpRequestHeader.Accept, "application/json")
                If method <> METHOD_GET Then
                    Throw New NotSupportedException("runAPICall: method " & method)
                End If
                Dim body As String = client.DownloadString(New Uri(New Uri(baseUrl), relativeUrl))
                If body IsNot Nothing AndAlso body.TrimStart().StartsWith("""") Then
                    Return New JavaScriptSerializer() With {.MaxJsonLength = Integer.MaxValue}.Deserialize(Of String)(body)
                End If
                Return body
            End Using
        End Function

    End Class

End Namespace
