Imports Firebase.Database
Imports Firebase.Database.Query

Public Class LoginForm1
    Public Shared currentLoggedInUser As UserInfo
    Private Shared ReadOnly SecurityBaseUrl As String = "https://YOUR-FIREBASE-PROJECT-default-rtdb.firebaseio.com/"

    Public Shared Function GetSecurityClient() As FirebaseClient
        Return New FirebaseClient(SecurityBaseUrl)
    End Function

    Private Sub ResetUI()
        ' Reset the state of the form
        OK.Enabled = True
        OK.Text = "OK"
        txtPassword.Text = ""
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Application.Exit()
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim msg As String = "To reset your password, please contact WeldeRix support:" & vbNewLine & vbNewLine &
                        "Email: support@vendor.example" & vbNewLine & vbNewLine &
                        "Please provide your username and/or company name."

        MessageBox.Show(msg, "Password Reset Help", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Async Function CheckForRequiredUpdate() As Task
        Try
            ' 1. Get Current Version
            Dim currentVersion As String = Application.ProductVersion

            ' 2. Get Required Version from Firebase
            Dim security = FirebaseModule.GetSecurityClient()
            Dim requiredVersion As String = Await security.Child("AppMeta").Child("LatestVersion").OnceSingleAsync(Of String)()

            ' 3. Compare and Force Update
            If Not String.IsNullOrEmpty(requiredVersion) AndAlso currentVersion <> requiredVersion Then
                MessageBox.Show($"An update (v{requiredVersion}) is required to continue." & vbCrLf & vbCrLf &
                                "The application will now close and open the download page.",
                                "Update Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                ' Open the download page
                Dim psi As New ProcessStartInfo("https://203.0.113.10/~billing/WeldeRix/setup.exe") With {.UseShellExecute = True}
                Process.Start(psi)

                ' Close the application immediately
                Application.Exit()
                End ' Stops all further execution
            End If
        Catch ex As Exception
        End Try
    End Function

    Private Async Sub LoginForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Await CheckForRequiredUpdate()
    End Sub

    Private Sub LoginForm1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Reset the button when the form becomes visible again
        If Me.Visible Then
            OK.Enabled = True
            OK.Text = "OK"
            Me.UseWaitCursor = False ' Ensure we reset the cursor state
            txtPassword.Text = ""
        End If
    End Sub
    Private Async Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        ' 1. Lock UI and Show Spinner
        OK.Enabled = False
        Me.UseWaitCursor = True
        OK.Text = "Logging in..."

        Try
            ' 2. Connect to Firebase Security DB
            Dim security = FirebaseModule.GetSecurityClient()

            ' 3. Fetch All Users (Includes Active & Inactive)
            ' We want to check status locally to give a specific "Locked" message
            Dim allUsers = Await security.Child("users").OnceAsync(Of UserInfo)()

            ' 4. Find User (Case Insensitive)
            Dim targetUser = allUsers.FirstOrDefault(Function(u) u.Key.Equals(txtUsername.Text, StringComparison.OrdinalIgnoreCase))

            If targetUser IsNot Nothing AndAlso targetUser.Object.password = txtPassword.Text Then

                ' --- ACCOUNT LOCKED CHECK ---
                If Not targetUser.Object.isActive Then
                    Dim msg = targetUser.Object.lockMessage
                    If String.IsNullOrEmpty(msg) Then msg = "Your account is currently inactive. Please contact support."

                    Me.UseWaitCursor = False
                    MessageBox.Show(msg, "Account Locked", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ResetUI()
                    Exit Sub
                End If

                ' --- SUCCESS ---
                ' Set Global User
                currentLoggedInUser = targetUser.Object
                ' IMPORTANT: Store the Firebase Key (The true Username)
                currentLoggedInUser.username = targetUser.Key

                ' TRIAL CHECK
                If currentLoggedInUser.TrialUser Then
                    Dim remaining As Integer = currentLoggedInUser.TrialLogins - currentLoggedInUser.LogInCount
                    If remaining <= 0 Then
                        Dim expMsg = currentLoggedInUser.lockMessage
                        If String.IsNullOrEmpty(expMsg) Then expMsg = "Your trial period has expired. Please contact support to upgrade."
                        Me.UseWaitCursor = False
                        MessageBox.Show(expMsg, "Trial Expired", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ResetUI()
                        Exit Sub
                    End If
                End If

                ' --- UPDATED LOGIN COUNTER ---
                ' 1. Flag the user as logged in and store the new count
                Dim newLoginCount As Integer = targetUser.Object.LogInCount + 1
                Await security.Child("users").Child(targetUser.Key).Child("LoggedIn").PutAsync(1)
                Await security.Child("users").Child(targetUser.Key).Child("LogInCount").PutAsync(newLoginCount)
                ' 2. Update Local Object for Trial Countdown consistency
                currentLoggedInUser.LogInCount = newLoginCount

                ' Save Settings
                My.Settings.CurrentCompany = currentLoggedInUser.companyID
                My.Settings.CompanyName = currentLoggedInUser.CompanyName
                My.Settings.LastUser = txtUsername.Text
                My.Settings.Save()

                ' Keep the wait cursor for at least 500ms
                Await Task.Delay(500)

                Me.UseWaitCursor = False

                Form1.Show()
                Me.Hide()
            Else
                ' Invalid Credentials
                Me.UseWaitCursor = False
                MessageBox.Show("Invalid Username or Password.", "Login Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ResetUI()
            End If

        Catch ex As Exception
            Me.UseWaitCursor = False
            MessageBox.Show("Login Error: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ResetUI()
        End Try
    End Sub

End Class
