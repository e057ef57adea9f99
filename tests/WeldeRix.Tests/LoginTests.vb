Imports System.Windows.Forms
Imports Xunit
Imports WeldeRix

Public Class LoginTests

    ''' <summary>
    ''' Builds and shows a new LoginForm1 inside Ui and returns it, so a test can use its own login
    ''' window and later close it through Ui.
    ''' </summary>
    Private Shared Function NewLoginWindow() As LoginForm1
        Return Ui(Function()
                      Dim window As New LoginForm1()
                      window.Show()
                      Return window
                  End Function)
    End Function

    <Fact>
    Public Sub SignInOpensTheMainWindowAndCountsTheLogin()
        Dim f = SignedIn()
        ' After one successful sign-in, the stored LogInCount must be exactly one more than
        ' LoginsBefore, and LoggedIn must read 1.
        Assert.Equal(LoginsBefore + 1, UserAfterSignIn.Value(Of Integer)("LogInCount"))
        Assert.Equal(1, UserAfterSignIn.Value(Of Integer)("LoggedIn"))
        ' Both visibility flags are read through Ui. The main window must be showing and the login
        ' window hidden.
        Assert.True(Ui(Function() f.Visible AndAlso Not Login().Visible))
        Assert.Equal(User, LoginForm1.currentLoggedInUser.username)
    End Sub

    <Fact>
    Public Sub RefusedSignInsShowTheirMessageAndStayOnTheLoginWindow()
        Start()
        ' The shared currentLoggedInUser is saved here and restored in Finally, so later tests see
        ' the same user no matter what these attempts do to it.
        Dim signedInUser = LoginForm1.currentLoggedInUser
        Dim window = NewLoginWindow()
        Try
            ' Each triple holds a username, a password and the exact dialog text expected. A wrong
            ' password, a suspended account and an expired trial each give a different refusal.
            For Each attempt In {({"thandi", "wrong", "Login Failed: Invalid Username or Password."}),
                                 ({"sipho", "arc123", "Account Locked: This account has been suspended. Please contact your administrator."}),
                                 ({"pieter", "spark99", "Trial Expired: Your trial period has expired. Please contact support to upgrade."})}
                ' The click is posted with UiPost, and the message it raises is then read back by
                ' Dialog.
                UiPost(Sub()
                           window.txtUsername.Text = attempt(0)
                           window.txtPassword.Text = attempt(1)
                           window.OK.PerformClick()
                       End Sub)
                Assert.Equal(attempt(2), Dialog())
                ' Before the next attempt, OK must be enabled again and the window visible, which
                ' shows that a refusal leaves the user on the login window.
                WaitFor(Function() window.OK.Enabled AndAlso window.Visible, "the login window back")
            Next
            ' After the refused trial sign-in, pieter's LogInCount still reads 15. MainWindowTests
            ' uses the same 15 as the limit it subtracts from to count logins left.
            Assert.Equal(15, Db("users/pieter/LogInCount").ToObject(Of Integer)())
        Finally
            LoginForm1.currentLoggedInUser = signedInUser
            Ui(Sub() window.Close())
        End Try
    End Sub

    <Fact>
    Public Sub OpeningTheLoginWindowAsksForAnotherRequiredVersion()
        Start()
        DbPut("AppMeta/LatestVersion", """9.9.9.9""")
        Dim window As LoginForm1 = Nothing
        Try
            UiPost(Sub()
                       window = New LoginForm1()
                       window.Show()
                   End Sub)
            Assert.StartsWith("Update Required: An update (v9.9.9.9) is required to continue.", Dialog())
        Finally
            ' AppMeta is removed before the second window opens, so that window finds no required
            ' version to ask for.
            DbDelete("AppMeta")
            Ui(Sub() window.Close())
        End Try
        window = NewLoginWindow()
        ' The 1.5-second pause gives any message box time to appear before the check for none.
        Threading.Thread.Sleep(1500)
        Assert.Null(OpenMessageBox())
        Ui(Sub() window.Close())
    End Sub

    <Fact>
    Public Sub ForgotPasswordShowsTheResetHelp()
        Start()
        Dim window = NewLoginWindow()
        ' The link click is simulated by calling OnLinkClicked with LinkLabel1's first link
        ' through Raise.
        UiPost(Sub() Raise(window.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(window.LinkLabel1.Links(0))))
        Assert.StartsWith("Password Reset Help: To reset your password, please contact WeldeRix support:", Dialog())
        Ui(Sub() window.Close())
    End Sub
End Class
