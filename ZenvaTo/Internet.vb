' Checks for an internet connection by requesting a fixed public web page. Any exception while
' creating or fetching the request returns False; a response, once closed, returns True.
Imports System.Net

Public Class Internet

#Region " Methods "

    Public Overloads Shared Function IsConnected() As Boolean

        Try

            'test if it is connected to www.microsoft.com
            Dim URL As New Uri("http://www.microsoft.com")
            Dim Req As WebRequest = WebRequest.Create(URL)
            Dim Resp As WebResponse = Req.GetResponse()
            'close the webresponse
            Resp.Close()

        Catch ex As Exception
            Return False
        End Try
        Return True


    End Function


#End Region

End Class
