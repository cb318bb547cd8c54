' Calls an HTTP auto-configuration API with HttpClient, blocking on each async call through
' .Result. CheckAutoConfigUploadTime returns the raw body of the time endpoint.
' GetAutoConfigurationFromWeb fetches an encrypted payload, decrypts it with a key derived from
' the request timestamp, and deserializes the JSON into AutoConfigWebApiModel. Both methods
' swallow exceptions and fall back to an empty string or an empty model.
Imports System.IO
Imports System.Net.Http.Headers
Imports belmemex.util
Imports Newtonsoft.Json

Public Class clsRestfull

    ''' <summary>
    ''' Checks the date time of the autoconfig in the web service
    ''' </summary>
    ''' <param name="ent_id"></param>
    ''' <param name="app_mode_id"></param>
    ''' <param name="product_id"></param>
    ''' <param name="api_url"></param>
    ''' <returns>string</returns>
    ''' <remarks></remarks>
    Public Function CheckAutoConfigUploadTime(ByVal ent_id As String, ByVal app_mode_id As String, ByVal product_id As String, ByVal api_url As String) As String
        Dim returnString As String
        Dim requestUri As String

        returnString = ""
        Try
            Using Client As New System.Net.Http.HttpClient
                ' The path api/AutoConfig/time/{ent_id}/{app_mode_id}/{product_id}/Info is joined
                ' to api_url with Path.Combine before being parsed as a Uri.
                requestUri = "api/AutoConfig/time/" & ent_id & "/" & app_mode_id & "/" & product_id & "/Info"
                Dim full_uri = New Uri(Path.Combine(api_url, requestUri))
                Using Response As System.Net.Http.HttpResponseMessage = Client.GetAsync(full_uri).Result
                    ' A failed status or any exception leaves the empty string as the result.
                    If (Response.IsSuccessStatusCode) Then
                        returnString = Response.Content.ReadAsStringAsync().Result
                    End If
                End Using
            End Using
        Catch ex As Exception

        End Try
        Return returnString
    End Function

    ''' <summary>
    ''' Gets the autoconfig data from the web
    ''' </summary>
    ''' <param name="ent_id"></param>
    ''' <param name="app_mode_id"></param>
    ''' <param name="product_id"></param>
    ''' <param name="web_address"></param>
    ''' <returns>AutoConfigWebApiModel</returns>
    ''' <remarks></remarks>
    Public Function GetAutoConfigurationFromWeb(ByVal ent_id As Integer, ByVal app_mode_id As String, ByVal product_id As String, ByVal web_address As String) As AutoConfigWebApiModel
        ' The same UTC timestamp string is sent in the URL and fed to GenerateEncryptionKey, so
        ' the decryption key is tied to this request's time.
        Dim CurrentTime As String = DateTime.Now.ToUniversalTime.ToString("yyyy-MM-dd HH.mm.ss")
        Dim encryption_key() As Byte = AES_Encryption.GenerateEncryptionKey(CurrentTime, 1)
        Dim responseString As String
        Dim decryptedString As String
        Dim return_message As String = ""
        Dim returnData As New AutoConfigWebApiModel
        Dim requestUri As String

        Try
            Using Client As New System.Net.Http.HttpClient
                requestUri = "api/AutoConfig/enterpriseID/" & ent_id & "/" & app_mode_id & "/" & product_id & "/" & CurrentTime & "/Info"
                Dim full_uri = New Uri(Path.Combine(web_address, requestUri))
                Using Response As System.Net.Http.HttpResponseMessage = Client.GetAsync(full_uri).Result
                    If (Not Response.IsSuccessStatusCode) Then
                        ' A non-success status returns a new model whose fields are all Nothing.
                        Return New AutoConfigWebApiModel
                    End If
                    responseString = Response.Content.ReadAsStringAsync().Result.ToString()
                    ' Strips one leading and one trailing double quote, so a body sent as a quoted
                    ' string is decrypted without its quotes.
                    If (responseString.StartsWith("""")) Then
                        responseString = responseString.Remove(0, 1)
                    End If
                    If (responseString.EndsWith("""")) Then
                        responseString = responseString.Remove(responseString.Length - 1, 1)
                    End If
                    decryptedString = AES_Encryption.AES_Decrypt(responseString, encryption_key, return_message)

                    ' The decrypted text must be JSON matching AutoConfigWebApiModel; a parse
                    ' error is swallowed, and the empty model created at the start is returned.
                    returnData = JsonConvert.DeserializeObject(Of AutoConfigWebApiModel)(decryptedString)

                End Using
            End Using
        Catch ex As Exception

        End Try


        Return returnData
    End Function


End Class
