''' <summary>
''' Posts a status update to Twitter through TwitterVB2, keeping the OAuth token and token secret in
''' two text files beside the running module. On load, if the token file reads without error, the
''' send routine runs at once. That routine reads both files, authenticates, posts the contents of a
''' third data file and then closes the form. If either token file cannot be read, the same routine
''' opens the authorization link in the browser so the user can get a PIN. The validate button
''' checks that PIN and writes the resulting token pair out as the two files, with shared fields
''' carrying file text and error messages between steps.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The single API object holds the token pair after ValidatePIN, which is read back from it,
    ''' and is authenticated again before each update.
    ''' </summary>
    Private tw As New TwitterVB2.TwitterAPI()


    Private consumerkey = "YOUR_CONSUMER_KEY"         'this is provided by Twitter
    Private consumerkeysecret = "YOUR_CONSUMER_SECRET"

    Private OAuthToken As String           ''this gets created only ONCE per application and sotred
    Private OAuthTokenSecret As String

    ''' <summary>
    ''' GetFileContents writes sErr only on failure, so a caller must clear it before a read to
    ''' trust an empty result.
    ''' </summary>
    Private sContents As String
    Private sErr As String
    Private sDataErr As String
    Private bAns As Boolean

    ''' <summary>
    ''' Returns the whole file as text; on any exception it stores the message in ErrInfo and
    ''' returns Nothing, and on success it leaves ErrInfo untouched.
    ''' </summary>
    Public Function GetFileContents(ByVal FullPath As String,
                       Optional ByRef ErrInfo As String = "") As String


        Dim strContents As String
        Dim objReader As System.IO.StreamReader
        Try

            objReader = New System.IO.StreamReader(FullPath)
            strContents = objReader.ReadToEnd()
            objReader.Close()
            Return strContents
        Catch Ex As Exception
            ErrInfo = Ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Creates or overwrites the file with strData and returns True; on failure it returns False
    ''' with the exception message in ErrInfo.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Try
            objWriter = New System.IO.StreamWriter(FullPath)
            objWriter.Write(strData)
            objWriter.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message

        End Try
        Return bAns
    End Function


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim pin As String = TextBox1.Text

        ' On success the library exposes the exchanged access token pair through OAuth_Token and
        ' OAuth_TokenSecret.
        Dim success As Boolean = tw.ValidatePIN(pin)

        If success Then
            OAuthToken = tw.OAuth_Token
            OAuthTokenSecret = tw.OAuth_TokenSecret

            'store the value for next time and send it off however you wish.
            Dim strAssemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
            ' Token files live in the folder of the running module, the same place the send
            ' routine reads them from.
            Dim strCommonDir As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)
            bAns = SaveTextToFile(OAuthToken, strCommonDir & "\twitteroauth.txt", sErr)
            If bAns Then
                Label1.Text = "File Saved!" & strCommonDir & "\twitteroauth.txt"
            Else
                Label1.Text = "Error Saving File: " & sErr
            End If
            ' The second save overwrites the first label text, so after two successes only "File
            ' Saved!" stays visible.
            bAns = SaveTextToFile(OAuthTokenSecret, strCommonDir & "\twitteroauth2.txt", sErr)
            If bAns Then
                Label1.Text = "File Saved!"
            Else
                Label1.Text = "Error Saving File: " & sErr
            End If
        Else
            Label1.Text = "Error validating PIN"
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strAssemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
        Dim strCommonDir As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)


        ' Cleared because a message left from an earlier failed read would otherwise look like a
        ' fresh failure.
        sErr = ""
        sContents = GetFileContents(strCommonDir & "\twitteroauth.txt", sErr)
        If sErr = "" Then
            OAuthToken = sContents
            Label1.Text = OAuthToken
            sContents = GetFileContents(strCommonDir & "\twitteroauth2.txt", sErr)
            If sErr = "" Then
                OAuthTokenSecret = sContents
                Label1.Text = OAuthTokenSecret

                Label1.Text = "sending data "
                Try
                    ' The send step runs only after both token files read cleanly.
                    tw.AuthenticateWith(consumerkey, consumerkeysecret, OAuthToken, OAuthTokenSecret)
                    sContents = GetFileContents(strCommonDir & "\twitterdata.txt", sDataErr)
                    ' In VB a Nothing string compares equal to "", so an unset sDataErr counts as no
                    ' error.
                    If sDataErr = "" Then
                        tw.Update(sContents)
                    End If
                    If sDataErr <> "" Then
                        Label1.Text = "error reading data to send file "
                        ' DoEvents lets the label repaint before Sleep blocks the UI thread for
                        ' two seconds.
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(2000)
                        Me.Close()
                    End If

                Catch ex As Exception
                    Label1.Text = "error sending data "
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(2000)
                Finally
                    ' Finally runs on every path out of the Try, so once both token files are read
                    ' the form closes whether the update succeeded or failed.
                    Me.Close()

                End Try


            Else
                If sErr <> "" Then
                    Label1.Text = "Error retrieving file: " & sErr
                    System.Windows.Forms.Application.DoEvents()
                    System.Threading.Thread.Sleep(1000)
                End If
            End If
        End If

        ' sErr is non-empty only when a token file read failed, so only then does the
        ' authorization link open; the user enters the shown PIN and presses the validate button.
        If sErr <> "" Then
            Label1.Text = "Loading Browser URL, you need to allow program access and enter the ID code shown "
            Dim url As String = tw.GetAuthorizationLink(consumerkey, consumerkeysecret)
            System.Diagnostics.Process.Start(url)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'this allows you to tweet once you're authorized
        tw.AuthenticateWith(consumerkey, consumerkeysecret, OAuthToken, OAuthTokenSecret)
        tw.Update("Hello World new 4")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strAssemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
        Dim strCommonDir As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)
        Label1.Text = strCommonDir
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strAssemblyLocation As String = System.Reflection.Assembly.GetExecutingAssembly.GetModules()(0).FullyQualifiedName
        Dim strCommonDir As String = System.IO.Path.GetDirectoryName(strAssemblyLocation)

        ' Only the token file is probed here, so a first run with no saved file just shows the
        ' form and waits for a click.
        sContents = GetFileContents(strCommonDir & "\twitteroauth.txt", sErr)
        If sErr = "" Then
            Call Button1_Click(sender, e)
        End If

    End Sub
End Class
