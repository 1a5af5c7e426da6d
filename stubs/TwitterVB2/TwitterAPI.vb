' Stand-in for the TwitterVB2 library and the service behind it, which can't be had here: only the
' members that Form1 calls. The service's side is kept in a folder, TWITTER_STANDIN_DIR, else
' twitter-standin under the system temp folder: each authorisation page, issued.txt (the access
' tokens it issued) and statuses.txt (the statuses posted).
Public Class TwitterAPI

    Private Shared rnd As New System.Random()

    Private RequestPIN As String
    Private Token As String
    Private TokenSecret As String

    Public Property OAuth_Token As String
    Public Property OAuth_TokenSecret As String

    Private Shared Function ServiceDir() As String
        Dim strDir As String = System.Environment.GetEnvironmentVariable("TWITTER_STANDIN_DIR")
        If String.IsNullOrEmpty(strDir) Then strDir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "twitter-standin")
        System.IO.Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    ''' <summary>
    ''' Makes a new request and its PIN; the link is the full path of the request's page, an
    ''' executable script that prints the PIN when started.
    ''' </summary>
    Public Function GetAuthorizationLink(ByVal ConsumerKey As String, ByVal ConsumerKeySecret As String) As String
        Dim RequestToken As String = System.Guid.NewGuid().ToString("N")
        RequestPIN = rnd.Next(1000000, 10000000).ToString()
        Dim strPage As String = System.IO.Path.Combine(ServiceDir(), RequestToken)
        System.IO.File.WriteAllText(strPage, "#!/bin/sh" & vbLf & "echo ""Request " & RequestToken & ": your PIN is " & RequestPIN & """" & vbLf)
        Dim psi As New System.Diagnostics.ProcessStartInfo("chmod", "+x """ & strPage & """")
        psi.UseShellExecute = False
        System.Diagnostics.Process.Start(psi).WaitForExit()
        Return strPage
    End Function

    ''' <summary>
    ''' True only for the PIN of this instance's request; then a new access token and secret are
    ''' issued.
    ''' </summary>
    Public Function ValidatePIN(ByVal PIN As String) As Boolean
        If RequestPIN Is Nothing OrElse PIN <> RequestPIN Then Return False
        RequestPIN = Nothing
        OAuth_Token = System.Guid.NewGuid().ToString("N")
        OAuth_TokenSecret = System.Guid.NewGuid().ToString("N")
        System.IO.File.AppendAllText(System.IO.Path.Combine(ServiceDir(), "issued.txt"), OAuth_Token & vbTab & OAuth_TokenSecret & vbLf)
        Return True
    End Function

    Public Sub AuthenticateWith(ByVal ConsumerKey As String, ByVal ConsumerKeySecret As String, ByVal OAuthToken As String, ByVal OAuthTokenSecret As String)
        Token = OAuthToken
        TokenSecret = OAuthTokenSecret
    End Sub

    ''' <summary>
    ''' Posts the status; throws when the credentials were never issued, as the service refuses them.
    ''' </summary>
    Public Sub Update(ByVal Status As String)
        Dim strIssued As String = System.IO.Path.Combine(ServiceDir(), "issued.txt")
        If Not System.IO.File.Exists(strIssued) OrElse
           System.Array.IndexOf(System.IO.File.ReadAllLines(strIssued), Token & vbTab & TokenSecret) < 0 Then
            Throw New System.UnauthorizedAccessException("Could not authenticate with OAuth.")
        End If
        System.IO.File.AppendAllText(System.IO.Path.Combine(ServiceDir(), "statuses.txt"), Status & vbLf)
    End Sub
End Class
