Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports ValtaLix
Imports Xunit

' Runs against the account service stand-in that http_proxy points at (stubs/with-service).
Public Class FrmLoginTests
    Implements IDisposable

    Private ReadOnly _form As frmLogin
    Private ReadOnly _messages As New List(Of String)
    Private ReadOnly _answers As New Queue(Of DialogResult)
    ''' <summary>
    ''' This is a Windows Forms timer, so its Tick runs on the UI thread. The modal message box's
    ''' own message loop keeps dispatching those ticks while PerformClick is still blocked inside
    ''' the click handler.
    ''' </summary>
    Private WithEvents _timer As New Timer With {.Interval = 50}

    ''' <summary>
    ''' Each test starts with no INI file and no regKey, so the form loads defaults. Passing False
    ''' lets DeleteSubKeyTree return quietly when the key is already gone.
    ''' </summary>
    Public Sub New()
        File.Delete(UserLoginConfigTests.IniPath)
        Registry.CurrentUser.DeleteSubKeyTree(regKey, False)
        _form = New frmLogin
        _form.Show()
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
        _form.Dispose()
    End Sub

    ' Answers the message box that is open with the next answer (No once they run out), keeping its text.
    Private Sub AnswerMessageBox(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        For Each box As Form In Application.OpenForms
            ' Skips the form under test and any box already answered, since a set DialogResult
            ' means it is closing.
            If box IsNot _form And box.Visible And box.DialogResult = DialogResult.None Then
                ' Reads the shown text from the box type's private field msgbox_text, then closes
                ' the box by setting DialogResult. Only one box is handled per tick.
                _messages.Add(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                box.DialogResult = If(_answers.Count > 0, _answers.Dequeue(), DialogResult.No)
                Return
            End If
        Next
    End Sub

    Private Function Box(ByVal name As String) As TextBox
        ' Searches nested controls too. Indexing (0) throws when no control has that name.
        Return _form.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Answers are queued before the click, so they are waiting when the handler opens its boxes.
    ''' PerformClick returns only after every box it opened has been answered.
    ''' </summary>
    Private Sub Click(ByVal name As String, ByVal ParamArray answers As DialogResult())
        For Each answer As DialogResult In answers
            _answers.Enqueue(answer)
        Next
        CType(_form.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    Private Sub SignIn(ByVal userName As String, ByVal password As String, ByVal ParamArray answers As DialogResult())
        Box("txtUserName").Text = userName
        Box("txtPassword").Text = password
        Click("btnOK", answers)
    End Sub

    <Fact>
    Public Sub OKSavesTheAccountToIniFileAndRegistry()
        SignIn("mlee", "Quiet&Lake+42")
        Assert.Empty(_messages)
        Assert.True(_form.IsDisposed)
        Dim text As String = File.ReadAllText(UserLoginConfigTests.IniPath)
        Assert.Contains("UserName=mlee" & vbCrLf, text)
        Assert.Contains("Passcode=615204" & vbCrLf, text)
        Assert.Contains("HostID=7002" & vbCrLf, text)
        Assert.Contains("SkypePrefix=+991" & vbCrLf, text)
        Assert.Contains("Includenumbers=8885550133" & vbCrLf, text)
        ' Expects the account's exclude numbers to be joined with ", " in one value.
        Assert.Contains("Excludenumbers=8885550144, 8885550155" & vbCrLf, text)
        ' Captures the stored password up to the CR. It must be non-empty, must not be the plain
        ' text, and must equal the registry value.
        Dim password As String = Regex.Match(text, "Password=(.*)\r").Groups(1).Value
        Assert.NotEmpty(password)
        Assert.DoesNotContain("Quiet&Lake+42", text)
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(regKey)
        Assert.Equal("mlee", key.GetValue("UserName"))
        Assert.Equal(password, key.GetValue("Password"))
        Assert.Equal(AppPath, key.GetValue("Path"))
    End Sub

    <Fact>
    Public Sub OKAsksForEmptyUserNameOrPassword()
        SignIn("", "Quiet&Lake+42")
        Assert.Equal({"Please enter User Name"}, _messages)
        Assert.Same(Box("txtUserName"), _form.ActiveControl)
        SignIn("mlee", "")
        Assert.Equal({"Please enter User Name", "Please enter Password"}, _messages)
        Assert.Same(Box("txtPassword"), _form.ActiveControl)
        Assert.False(_form.IsDisposed)
        Assert.False(File.ReadAllText(UserLoginConfigTests.IniPath).Contains("UserName=mlee"))
    End Sub

    <Fact>
    Public Sub OKWithWrongPasswordShowsTheServiceErrorAndAsksAgainOrSavesNothing()
        ' Yes and Yes retry twice and No stops, so the service is asked three times, each failure
        ' shows its error description, and the form then closes without saving the account.
        SignIn("mlee", "wrong", DialogResult.Yes, DialogResult.Yes, DialogResult.No)
        Assert.Equal(3, _messages.Count)
        Assert.All(_messages, Sub(m) Assert.Equal("Please try again.  We could not read your account information. Error detail : Wrong password.", m))
        Assert.True(_form.IsDisposed)
        Assert.DoesNotContain("UserName=mlee", File.ReadAllText(UserLoginConfigTests.IniPath))
        ' OpenSubKey must return a key here, so the form creates regKey even when sign-in fails.
        ' Only the UserName value is absent.
        Assert.Null(Registry.CurrentUser.OpenSubKey(regKey).GetValue("UserName"))
    End Sub

    <Fact>
    Public Sub CancelRetriesOrSavesWithoutCredentials()
        ' With empty boxes, Yes to "try again" leads to "Please enter User Name", which is
        ' answered OK, and the form stays open. Cancel with filled boxes and the answer No then
        ' closes the form and saves blank credentials.
        Click("btnCancel", DialogResult.Yes, DialogResult.OK)
        Assert.Equal({"Please try again.  We could not read your account information.", "Please enter User Name"}, _messages)
        Assert.False(_form.IsDisposed)
        Box("txtUserName").Text = "mlee"
        Box("txtPassword").Text = "Quiet&Lake+42"
        Click("btnCancel", DialogResult.No)
        Assert.True(_form.IsDisposed)
        Dim text As String = File.ReadAllText(UserLoginConfigTests.IniPath)
        Assert.Contains("[User Info]" & vbCrLf & "UserName=" & vbCrLf & "Password=" & vbCrLf, text)
        Assert.Contains("[Data]" & vbCrLf & "Includenumbers=" & vbCrLf & "Excludenumbers=", text)
        Assert.Null(Registry.CurrentUser.OpenSubKey(regKey).GetValue("UserName"))
    End Sub

    <Fact>
    Public Sub ServiceCallsAnswerOrFail()
        Box("txtUserName").Text = "mlee"
        Box("txtPassword").Text = "Quiet&Lake+42"
        ' True means the service answered. The three arguments are passed empty.
        Assert.True(_form.CallByELDALIO("", "", ""))
        Using answer As New StreamReader(_form.GetURLDataBin(_form.GetDefaultURL()))
            Assert.Contains("<passcode>615204</passcode>", answer.ReadToEnd())
        End Using
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
        Try
            Assert.False(_form.CallByELDALIO("", "", ""))
            Assert.Throws(Of WebException)(Function() _form.GetURLDataBin(_form.GetDefaultURL()))
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    <Fact>
    Public Sub SubscribeOpensTheSignUpPage()
        Dim opened As String = Path.GetTempFileName()
        ' The file named by SHELL32_OUT receives the verb and target that ShellExecute was called
        ' with. The test expects "open" and the sign-up page.
        Environment.SetEnvironmentVariable("SHELL32_OUT", opened)
        Click("btnSubscribe")
        Assert.Equal({"Please enter your account information after you sign up"}, _messages)
        Assert.Equal("open http://hidefconferencing.com/?utm_source=plugin&utm_medium=outlook&utm_content=link&utm_campaign=organic" & vbLf, File.ReadAllText(opened))
        Assert.False(_form.IsDisposed)
    End Sub
End Class
