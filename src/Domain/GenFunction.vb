Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Shared helpers of the lab portal pages: the sign-in check, the error log and date text.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Sends a user who has not signed in to the lab portal (no LPRHCode in the session) to the
        ''' portal's sign-in page.
        ''' </summary>
        Public Sub CheckLPSession()
            If HttpContext.Current.Session("LPRHCode") Is Nothing Then
                HttpContext.Current.Response.Redirect("~/LP/LPLogin.aspx")
            End If
        End Sub

        ''' <summary>
        ''' Appends the time, the message, the two details and the exception to App_Data/LabPortal.log.
        ''' </summary>
        Public Sub AddToLogFile(ByVal Message As String, ByVal ex As Exception, ByVal Detail1 As String, ByVal Detail2 As String)
            Dim LogPath As String = Hosting.HostingEnvironment.MapPath("~/App_Data/LabPortal.log")
            IO.File.AppendAllText(LogPath, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Message & " " & Detail1 & " " & Detail2 & vbCrLf & ex.ToString & vbCrLf)
        End Sub

        ''' <summary>
        ''' Parses the text exactly in the given format. Returns False, leaving Result unchanged, when
        ''' the text does not fit the format.
        ''' </summary>
        Public Function ConvertToDate(ByVal DateText As String, ByRef Result As Date, ByVal Format As String) As Boolean
            Dim Parsed As Date
            If Not Date.TryParseExact(DateText, Format, CultureInfo.InvariantCulture, DateTimeStyles.None, Parsed) Then Return False
            Result = Parsed
            Return True
        End Function

        Public Function GetDateString(ByVal Value As Date, ByVal Format As String) As String
            Return Value.ToString(Format, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
