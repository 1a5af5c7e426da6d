' Each job of Form1 run as the user runs it: the form shown, its buttons clicked, with the
' TwitterVB2 stand-in's folder (TWITTER_STANDIN_DIR) as the service. The tests share the files
' beside belsaren.exe, so they sit in one class and each starts with none of them.
Public Class Form1Tests

    ''' <summary>
    ''' The folder holding the assembly that defines Form1; the form's token and data files are
    ''' looked for here, beside belsaren.exe.
    ''' </summary>
    Private ReadOnly strCommonDir As String = System.IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location)
    Private ReadOnly strServiceDir As String = System.Environment.GetEnvironmentVariable("TWITTER_STANDIN_DIR")

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this cleanup runs before every test and no test
    ''' sees another's files.
    ''' </summary>
    Public Sub New()
        For Each strName As String In {"twitteroauth.txt", "twitteroauth2.txt", "twitterdata.txt"}
            Dim strPath As String = System.IO.Path.Combine(strCommonDir, strName)
            ' AFailedSaveShowsItsOwnError leaves an empty directory named twitteroauth2.txt;
            ' File.Delete cannot remove a directory, and the non-recursive Directory.Delete is
            ' enough because that directory is empty.
            If System.IO.Directory.Exists(strPath) Then System.IO.Directory.Delete(strPath)
            System.IO.File.Delete(strPath)
        Next
        If System.IO.Directory.Exists(strServiceDir) Then System.IO.Directory.Delete(strServiceDir, True)
    End Sub

    Private Function ShownForm() As Form1
        Dim frm As New Form1()
        frm.Show()
        ' DoEvents lets the form's pending show-time work run before the test checks labels, pages
        ' or statuses.
        System.Windows.Forms.Application.DoEvents()
        Return frm
    End Function

    ' The authorisation pages made so far; each is named after its request token.
    Private Function Pages() As String()
        If Not System.IO.Directory.Exists(strServiceDir) Then Return New String() {}
        Return System.Array.FindAll(System.IO.Directory.GetFiles(strServiceDir), Function(f) Not f.EndsWith(".txt"))
    End Function

    Private Function PagePIN() As String
        ' Reads only the first page, so exactly one request must exist; from "your PIN is 4821937"
        ' group 1 gives "4821937".
        Return System.Text.RegularExpressions.Regex.Match(System.IO.File.ReadAllText(Pages()(0)), "PIN is (\d+)").Groups(1).Value
    End Function

    ' Start, then the PIN that the page shows, then "Send the data".
    Private Sub Authorise(ByVal frm As Form1)
        frm.Button1.PerformClick()
        frm.TextBox1.Text = PagePIN()
        frm.Button2.PerformClick()
    End Sub

    Private Function Statuses() As String()
        Dim strPath As String = System.IO.Path.Combine(strServiceDir, "statuses.txt")
        If Not System.IO.File.Exists(strPath) Then Return New String() {}
        Return System.IO.File.ReadAllLines(strPath)
    End Function

    <Xunit.Fact>
    Public Sub StartWithNoTokensMakesAnAuthorisationRequest()
        Dim frm As Form1 = ShownForm()
        frm.Button1.PerformClick()
        Xunit.Assert.StartsWith("Loading Browser URL", frm.Label1.Text)
        Xunit.Assert.Single(Pages())
        frm.Close()

        ' With the token but not its secret the form stays open for the PIN.
        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitteroauth.txt"), "issued")
        ' A token file without its secret still counts as not authorised: showing the form makes a
        ' second request on its own, with no click.
        frm = ShownForm()
        Xunit.Assert.False(frm.IsDisposed)
        Xunit.Assert.StartsWith("Loading Browser URL", frm.Label1.Text)
        Xunit.Assert.Equal(2, Pages().Length)
        frm.Close()
    End Sub

    <Xunit.Fact>
    Public Sub OnlyThePagesPinStoresTheIssuedAccess()
        Dim frm As Form1 = ShownForm()
        frm.Button1.PerformClick()
        frm.TextBox1.Text = "0"
        frm.Button2.PerformClick()
        Xunit.Assert.False(System.IO.File.Exists(System.IO.Path.Combine(strCommonDir, "twitteroauth.txt")))

        ' A wrong PIN leaves the request's PIN in place, so the same page's PIN still succeeds
        ' afterwards.
        frm.TextBox1.Text = PagePIN()
        frm.Button2.PerformClick()
        Dim strToken As String = System.IO.File.ReadAllText(System.IO.Path.Combine(strCommonDir, "twitteroauth.txt"))
        Dim strSecret As String = System.IO.File.ReadAllText(System.IO.Path.Combine(strCommonDir, "twitteroauth2.txt"))
        ' The stored pair must be one the service issued, written tab-joined in issued.txt.
        Xunit.Assert.Contains(strToken & vbTab & strSecret, System.IO.File.ReadAllLines(System.IO.Path.Combine(strServiceDir, "issued.txt")))
        Xunit.Assert.Equal("File Saved!", frm.Label1.Text)
        frm.Close()
    End Sub

    <Xunit.Fact>
    Public Sub AFailedSaveShowsItsOwnError()
        Dim strPath As String = System.IO.Path.Combine(strCommonDir, "twitteroauth2.txt")
        System.IO.Directory.CreateDirectory(strPath)
        Dim strExpected As String = ""
        Try
            ' Opening the same path the same way gives the exact message the form should show,
            ' whatever the platform's wording.
            Call New System.IO.StreamWriter(strPath).Close()
        Catch ex As Exception
            strExpected = ex.Message
        End Try
        Dim frm As Form1 = ShownForm()
        Authorise(frm)
        Xunit.Assert.Equal("Error Saving File: " & strExpected, frm.Label1.Text)
        frm.Close()
    End Sub

    <Xunit.Fact>
    Public Sub StartWithStoredTokensPostsTheDataFileAndCloses()
        Dim frm As Form1 = ShownForm()
        Authorise(frm)
        ' The data file is written only after authorising, so the post happens on this click.
        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitterdata.txt"), "water level 42")
        frm.Button1.PerformClick()
        Xunit.Assert.Equal("water level 42", Statuses().Last())
        Xunit.Assert.True(frm.IsDisposed)
    End Sub

    <Xunit.Fact>
    Public Sub AMissingDataFileOrRefusedTokensPostNothing()
        Dim frm As Form1 = ShownForm()
        Authorise(frm)
        ' With no twitterdata.txt the read error is shown, yet the form still closes.
        frm.Button1.PerformClick()
        Xunit.Assert.Equal("error reading data to send file ", frm.Label1.Text)
        Xunit.Assert.True(frm.IsDisposed)

        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitteroauth.txt"), "never")
        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitteroauth2.txt"), "issued")
        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitterdata.txt"), "water level 42")
        frm = ShownForm()
        Xunit.Assert.Equal("error sending data ", frm.Label1.Text)
        Xunit.Assert.Empty(Statuses())
    End Sub

    <Xunit.Fact>
    Public Sub StoredTokensPostWhenTheFormIsShown()
        ' Authorises on a throwaway form; the next form posts while being shown, with no click.
        Authorise(ShownForm())
        System.IO.File.WriteAllText(System.IO.Path.Combine(strCommonDir, "twitterdata.txt"), "unattended")
        Dim frm As Form1 = ShownForm()
        Xunit.Assert.Equal("unattended", Statuses().Last())
        Xunit.Assert.True(frm.IsDisposed)
    End Sub
End Class
