Imports System.IO
Imports Microsoft.Win32.Registry
Imports System.IO.StreamWriter
Imports System.Net
Imports System.Security.Cryptography
Imports System.IO.MemoryStream
Imports System.IO.Path
Imports ValtaLix.IniConfigration
Imports System.Xml
Imports System.Threading
Imports System.Runtime.InteropServices.Marshal

Public Class frmLogin
    Dim _info As UserLoginConfig
    Dim switch As Boolean
    ''' <summary>
    ''' Replaced by a new DataSet at the start of every LoadXML call. Only the UsedCancel = False
    ''' path of ApplySettings reads it, so that path must run after LoadXML.
    ''' </summary>
    Private _dataSet As DataSet = Nothing
    Public Sub New()
        ' This call is required by Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        switch = False
        ' A failure here is only traced, so the form still opens. _info then stays Nothing, and
        ' later calls on it throw into their callers' catch blocks.
        Try
            AddTrace("Creating New UserLoginConfig class Object")
            _info = New UserLoginConfig
            AddTrace("New UserLoginConfig class Object Created")
        Catch ex As Exception
            AddTrace("Error While creating the UserLoginConfig class Object")
        End Try

    End Sub
    ''' <summary>
    ''' The trimmed user name and password are percent-encoded with Uri.EscapeDataString so that
    ''' characters such as &amp; or = cannot split the query. For example, the password "a&amp;b" is
    ''' sent as "a%26b".
    ''' </summary>
    Public Function GetDefaultURL() As String
        Return "http://hidefconferencing.com/xmlapi/hscfunction.jsp?username=" & Uri.EscapeDataString(Me.txtUserName.Text.Trim) & "&password=" & Uri.EscapeDataString(Me.txtPassword.Text.Trim) & "&vid=100&origin=outlook"
    End Function

    ''' <summary>
    ''' Sends one GET to the URL from GetDefaultURL. Any response that GetResponse accepts returns
    ''' True, and any exception returns False.
    ''' </summary>
    Public Function CallByELDALIO(ByVal number As String, ByVal GroupName As String, ByVal Username As String) As Boolean
        Dim objRequest As HttpWebRequest = Nothing
        Dim objResponse As HttpWebResponse = Nothing
        Dim strURL As String = ""
        Try
            strURL = GetDefaultURL()
            ' Only the text before the first '?' is traced, so the query string holding the user
            ' name and password never reaches the trace.
            AddTrace("Connection URL = " & strURL.Split("?"c)(0))

            objRequest = CType(WebRequest.Create(strURL), HttpWebRequest)
            objRequest.Method = "GET"
            ' HttpWebRequest.GetResponse throws a WebException for error status codes, so the code
            ' below runs only after a success status.
            objResponse = CType(objRequest.GetResponse(), HttpWebResponse)

            If objRequest.HaveResponse Then
                AddTrace("Connection Response : " & objResponse.StatusDescription)
            End If
            Return True
        Catch ex As ThreadAbortException
            Return False
        Catch ex As Exception
            AddTrace("Error :- " & ex.Message)
            Return False
        Finally
            ' Abort and Close each have their own Try, so a failure in Abort cannot stop the
            ' response from being closed.
            Try
                If objRequest IsNot Nothing Then
                    objRequest.Abort()
                End If
            Catch ex As Exception

            End Try

            Try
                If objResponse IsNot Nothing Then

                    objResponse.Close()
                End If

            Catch ex As Exception

            End Try
            objRequest = Nothing
            objResponse = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the live response stream, and the caller must dispose it. A WebException is traced
    ''' and rethrown so LoadXML can offer a retry. Any other exception returns Nothing, because
    ''' strStream is assigned only just before the normal Return.
    ''' </summary>
    Public Function GetURLDataBin(ByVal URL As String, Optional ByRef UserName As String = "", Optional ByRef Password As String = "") As Stream
        Dim objRequest As HttpWebRequest = Nothing
        Dim objResponse As HttpWebResponse
        Dim strStream As Stream = Nothing
        objResponse = Nothing
        Try
            objRequest = CType(WebRequest.Create(URL), HttpWebRequest)
            ' Credentials are attached only when a non-empty UserName is passed. LoadXML passes
            ' only the URL, so its requests carry none.
            If Len(UserName) > 0 Then
                objRequest.Credentials = New NetworkCredential("root", "PASSWORD_PLACEHOLDER")
            End If
            objResponse = CType(objRequest.GetResponse(), HttpWebResponse)
            strStream = objResponse.GetResponseStream
            Return strStream
        Catch ex As Net.WebException
            AddTrace("Error : GetURLDataBin - " & ex.Message)
            Throw
        Catch ex As Exception
            AddTrace("Error : GetURLDataBin - " & ex.Message)
            Return strStream
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Downloads the account XML into _dataSet and checks it. An ERROR table raises its first row's
    ''' description, and a missing STATUS table or a result other than "OK" raises "Please try
    ''' again.". Each failure is traced and shown in a Yes/No box. Yes calls LoadXML again,
    ''' recursively. No sets switch in the cases below where it is assigned.
    ''' </summary>
    Private Sub LoadXML()
        ' A new DataSet on each attempt means a retry never mixes tables from an earlier response.
        _dataSet = New DataSet("Directory")
        Try
            Dim strURL As String = GetDefaultURL()
            Try
                AddTrace("Trying to get data from ELDALIO")
                ' The Using block closes the response stream after ReadXml has consumed it.
                Using data As Stream = GetURLDataBin(strURL)
                    _dataSet.ReadXml(data, XmlReadMode.Auto)
                End Using
                AddTrace("Data received from ELDALIO")
                If _dataSet.Tables.Contains("ERROR") = True Then
                    ' ArgumentException is not caught by the ArgumentOutOfRangeException handler
                    ' below, so this exception and the two "Please try again." exceptions reach
                    ' the outer handler.
                    Throw New ArgumentException(_dataSet.Tables("ERROR").Rows(0)("description"))
                Else
                    If _dataSet.Tables.Contains("STATUS") = True Then
                        ' Rows(0) on an empty STATUS table throws, and that exception also ends up
                        ' in the outer handler.
                        If _dataSet.Tables("STATUS").Rows(0)("result").ToString <> "OK" Then
                            Throw New ArgumentException("Please try again.")
                        End If
                    Else
                        Throw New ArgumentException("Please try again.")
                    End If
                End If
            Catch ex As Net.WebException
                ' WebException path. When the message is blank, the dialog offers no way to set
                ' switch, so declining leaves btnOK_Click free to apply the settings.
                AddTrace(ex, "While getting XML Data from ELDALIO-> ")
                If ex.Message.Trim.Length > 0 Then
                    If (MsgBox("Please try again.  We could not read your account information. Error detail : " & ex.Message, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
                        LoadXML()
                    Else
                        switch = True
                    End If
                Else
                    If (MsgBox("Please try again.  We could not read your account information.", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
                        LoadXML()
                    End If
                End If
            Catch ex As ArgumentOutOfRangeException
                ' In the ArgumentOutOfRangeException path, declining never sets switch in either
                ' branch, so the caller still saves whatever tables were read.
                AddTrace(ex, "While getting XML Data from ELDALIO-> ")
                If ex.Message.Trim.Length > 0 Then
                    If (MsgBox("Please try again.  We could not read your account information. Error detail : " & ex.Message, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
                        LoadXML()
                    End If
                Else
                    If (MsgBox("Please try again.  We could not read your account information.", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
                        LoadXML()
                    End If
                End If
            End Try
        Catch ex As Exception
            ' Catches every other exception, including those raised above for the ERROR and STATUS
            ' tables.
            AddTrace(ex, "While getting XML Data from ELDALIO-> ")
            If ex.Message.Trim.Length > 0 Then
                If (MsgBox("Please try again.  We could not read your account information. Error detail : " & ex.Message, MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
                    LoadXML()
                Else
                    switch = True
                End If
            Else
                ' An Information-only box can only return Ok, so after this message switch is
                ' always set and nothing is saved.
                If (MsgBox("We could not log you in to www.hidefconferencing.com. Please enter your account information in Outlook under Manage Renveria/Options.", MsgBoxStyle.Information) = MsgBoxResult.Ok) Then switch = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the first PARAMETERS row into _info: passcode, hostid and skype_prefix go to "Meeting
    ''' Info", and the include and exclude lists go to "DATA". ApplySettings persists the values
    ''' afterwards.
    ''' </summary>
    Private Sub UpdateValuesFromXML(ByVal ini As UserLoginConfig)
        ' Any failing statement is skipped, for example a missing column or a DBNull that cannot
        ' convert to String. The affected variable then keeps its empty default, and execution
        ' carries on with the next statement.
        On Error Resume Next

        If _dataSet.Tables.Contains("PARAMETERS") = True Then
            If _dataSet.Tables("PARAMETERS").Rows.Count > 0 Then
                Dim _passcode As String = ""
                Dim _HostID As String = ""
                Dim _skype_prefix As String = ""
                Dim _includenumber As String = ""
                Dim _excludenumber As String = ""

                If _dataSet.Tables.Contains("PARAMETERS") = True Then
                    _passcode = _dataSet.Tables("PARAMETERS").Rows(0)("passcode")
                    _HostID = _dataSet.Tables("PARAMETERS").Rows(0)("hostid")
                    _skype_prefix = _dataSet.Tables("PARAMETERS").Rows(0)("skype_prefix")
                    ' When the response produced a separate includenumber table, as DataSet
                    ' inference does for repeated elements, every row's first column is joined.
                    ' Otherwise the single PARAMETERS column is used. For example, rows "111" and
                    ' "222" give "111, 222, ".
                    If _dataSet.Tables.Contains("includenumber") = False Then
                        _includenumber = _dataSet.Tables("PARAMETERS").Rows(0)("includenumber")
                    Else
                        For Each rr As DataRow In _dataSet.Tables("includenumber").Rows
                            _includenumber += rr(0) & ", "
                        Next
                    End If
                    ' Same rule as the include list, applied to excludenumber.
                    If _dataSet.Tables.Contains("excludenumber") = False Then
                        _excludenumber = _dataSet.Tables("PARAMETERS").Rows(0)("excludenumber")
                    Else
                        For Each rr As DataRow In _dataSet.Tables("excludenumber").Rows
                            _excludenumber += rr(0) & ", "
                        Next
                    End If
                Else
                    If _dataSet.Tables.Contains("includenumber") = True Then
                        For Each rr As DataRow In _dataSet.Tables("includenumber").Rows
                            _includenumber += rr(0) & ", "
                        Next
                    End If
                    If _dataSet.Tables.Contains("excludenumber") = True Then
                        For Each rr As DataRow In _dataSet.Tables("excludenumber").Rows
                            _excludenumber += rr(0) & ", "
                        Next
                    End If
                End If
                ' Cuts the trailing separator. In "111, 222, " LastIndexOf(", ") is 8, so
                ' Substring(0, 8) gives "111, 222". An empty string stays empty.
                If (_includenumber.EndsWith(", ")) Then _includenumber = _includenumber.Substring(0, _includenumber.LastIndexOf(", "))
                If (_excludenumber.EndsWith(", ")) Then _excludenumber = _excludenumber.Substring(0, _excludenumber.LastIndexOf(", "))
                _info.ChangeValue("Passcode", "Meeting Info", _passcode.Trim)
                _info.ChangeValue("HostID", "Meeting Info", _HostID.Trim)
                _info.ChangeValue("SkypePrefix", "Meeting Info", _skype_prefix.Trim)
                _info.ChangeValue("Includenumbers", "DATA", _includenumber.Trim)
                _info.ChangeValue("Excludenumbers", "DATA", _excludenumber.Trim)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both fields must be non-blank before any network call. The form then closes whether or not
    ''' the settings were saved.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            AddTrace("Applying the Settings made by User")
            If (txtUserName.Text.Trim.Length = 0) Then
                MsgBox("Please enter User Name", MsgBoxStyle.Exclamation, "Login")
                txtUserName.Focus()
                Return
            End If
            If (txtPassword.Text.Trim.Length = 0) Then
                MsgBox("Please enter Password", MsgBoxStyle.Exclamation, "Login")
                txtPassword.Focus()
                Return
            End If
            ' LoadXML may show dialogs and recurse on retries. Its only signal back to this method
            ' is switch.
            LoadXML()
            If switch = False Then
                ApplySettings(False)
                AddTrace("Settings Saved succesfully.")
            End If
            Me.Close()
            AddTrace("Closing Login Form.")
        Catch ex As Exception
            AddTrace("Error while applying setting.")
            MsgBox("Error while applying setting. Error Detail : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' First makes sure all three sections and every known key exist, adding empty ones where
    ''' needed, and saves the file. When UsedCancel is True, the method stops after this save and
    ''' writes no user values.
    ''' </summary>
    Private Function ApplySettings(ByVal UsedCancel As Boolean) As Boolean
        Try
            If (_info.IsSectionExists("User Info") = False) Then _info.AddNewSection("User Info")
            If (_info.IsSectionExists("Meeting Info") = False) Then _info.AddNewSection("Meeting Info")
            If (_info.IsSectionExists("DATA") = False) Then _info.AddNewSection("DATA")

            If (_info.IsKeyExists("UserName", "User Info") = False) Then _info.AddNewKey("UserName", "", "User Info")
            If (_info.IsKeyExists("Password", "User Info") = False) Then _info.AddNewKey("Password", "", "User Info")

            If (_info.IsKeyExists("UseTollFree", "Meeting Info") = False) Then _info.AddNewKey("UseTollFree", "", "Meeting Info")
            If (_info.IsKeyExists("SkypeNumer", "Meeting Info") = False) Then _info.AddNewKey("SkypeNumer", "", "Meeting Info")
            If (_info.IsKeyExists("SkypePrefix", "Meeting Info") = False) Then _info.AddNewKey("SkypePrefix", "", "Meeting Info")
            If (_info.IsKeyExists("Passcode", "Meeting Info") = False) Then _info.AddNewKey("Passcode", "", "Meeting Info")
            If (_info.IsKeyExists("HostID", "Meeting Info") = False) Then _info.AddNewKey("HostID", "", "Meeting Info")
            If (_info.IsKeyExists("ModeratorSkypeNumber", "Meeting Info") = False) Then _info.AddNewKey("ModeratorSkypeNumber", "", "Meeting Info")
            If (_info.IsKeyExists("ModeratorTelephoneNumber", "Meeting Info") = False) Then _info.AddNewKey("ModeratorTelephoneNumber", "", "Meeting Info")

            If (_info.IsKeyExists("Includenumbers", "DATA") = False) Then _info.AddNewKey("Includenumbers", "", "DATA")
            If (_info.IsKeyExists("Excludenumbers", "DATA") = False) Then _info.AddNewKey("Excludenumbers", "", "DATA")

            _info.SaveUserInfo()

            Dim strEncPass As String
            strEncPass = ""
            If UsedCancel = False Then
                _info.UserName = txtUserName.Text.Trim

                If Me.txtPassword.Text.Trim.Length > 0 Then
                    ' strPass and encryptPWD are shared members. strPass was padded to 5000 spaces
                    ' in frmLogin_Load before this point.
                    strPass = txtPassword.Text.Trim
                    strEncPass = encryptPWD()
                    ' The encrypted text is cut before its first vbNullChar. If there is none,
                    ' InStr returns 0, Strings.Left receives -1 and throws, and the catch below
                    ' reports the error.
                    _info.Password = Strings.Left(strEncPass, InStr(strEncPass, vbNullChar) - 1)

                Else
                    _info.Password = ""
                End If


                ' The table count is zero when LoadXML failed before or during ReadXml, so the
                ' server values are written only when a response was parsed.
                If _dataSet.Tables.Count > 0 Then
                    UpdateValuesFromXML(_info)
                    ' SaveToRegistry uses the cached fields set through the UserName and Password
                    ' setters above.
                    _info.SaveToRegistry()
                End If
                ' Saves again so the values written after the first save reach the file.
                _info.SaveUserInfo()
            End If
            Return True
        Catch ex As Exception
            AddTrace("Error While ApplySettings the Settings : Error Message : " & ex.Message)
            MsgBox("Error While ApplySettings the Settings : Error Message : " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The information box is shown before the page opens.
    ''' </summary>
    Private Sub btnSubscribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubscribe.Click
        MsgBox("Please enter your account information after you sign up", MsgBoxStyle.Information)
        AddTrace("Calling Subscribing Form")
        ' ShellExecute opens the URL with the "open" verb.
        ShellExecute(0, "open", "http://hidefconferencing.com/?utm_source=plugin&utm_medium=outlook&utm_content=link&utm_campaign=organic", Nothing, Nothing, 3)
    End Sub

    ''' <summary>
    ''' The dialog text is the same as LoadXML's retry prompt. Yes runs the whole OK path, including
    ''' field validation. No saves only the section and key structure (UsedCancel = True) and
    ''' closes.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If (MsgBox("Please try again.  We could not read your account information.", MsgBoxStyle.YesNo + MsgBoxStyle.Information) = MsgBoxResult.Yes) Then
            btnOK_Click(sender, e)
        Else
            ApplySettings(True)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs however the form closes. It writes AppPath under regKey, then disposes _info. Any
    ''' exception is swallowed, including the one raised when _info is Nothing.
    ''' </summary>
    Private Sub frmLogin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Using subKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(regKey)
                subKey.SetValue("Path", AppPath.Trim)
            End Using

            _info.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' "{0,-5000}" left-aligns an empty string in a field 5000 wide, which gives 5000 spaces.
        ' Load runs before any button click can call encryptPWD.
        strEncrypt = String.Format("{0,-5000}", "")
        strDecrypt = String.Format("{0,-5000}", "")
        strPass = String.Format("{0,-5000}", "")
    End Sub
    ''' <summary>
    ''' Wraps the IniFile at AppPath\IniFileName. The constructor normalizes the file, the
    ''' properties and ChangeValue edit the in-memory _myIni, and only SaveUserInfo writes it to
    ''' disk.
    ''' </summary>
    Public Class UserLoginConfig
        Implements IDisposable

        Private _myIni As IniFile

        ''' <summary>
        ''' Shared scratch field that every property getter overwrites with the key it just read.
        ''' </summary>
        Private _key As Key
        Private _userName As String = ""
        Private _password As String = ""
        Private _tollFreeNumber As String
        Private _useTollFree As Boolean

        ''' <summary>
        ''' If the file is missing, writes a template in which only the two moderator keys have
        ''' values. Otherwise, reads every known key and rewrites the file with exactly those keys
        ''' in a fixed order, so any other keys or sections are dropped. Keys that are absent become
        ''' empty.
        ''' </summary>
        Public Sub New()
            If IO.File.Exists(AppPath & "\" & IniFileName) = False Then
                ' File.AppendText creates the file, since it does not exist on this branch.
                Dim sw As StreamWriter = File.AppendText(AppPath & "\" & IniFileName)
                Dim iniString As String = ""
                iniString += "[User Info]" & vbCrLf
                iniString += "UserName=" & vbCrLf
                iniString += "Password=" & vbCrLf & vbCrLf
                iniString += "[Meeting Info]" & vbCrLf
                iniString += "UseTollFree=" & vbCrLf
                iniString += "SkypeNumer=" & vbCrLf
                iniString += "SkypePrefix=" & vbCrLf
                iniString += "Passcode=" & vbCrLf
                iniString += "HostID=" & vbCrLf
                iniString += "ModeratorSkypeNumber=456" & vbCrLf
                iniString += "ModeratorTelephoneNumber=5550100100" & vbCrLf & vbCrLf
                iniString += "[Data]" & vbCrLf
                iniString += "Includenumbers=" & vbCrLf
                iniString += "Excludenumbers=" & vbCrLf
                sw.Write(iniString)
                sw.Close()
                sw = Nothing
            Else

                Dim tmpini As IniFile = New IniFile(AppPath & "\" & IniFileName, True)
                Dim iniString As String = ""
                iniString += "[User Info]" & vbCrLf
                iniString += "UserName=" & GetKeyVal(tmpini, "UserName", "User Info") & vbCrLf
                iniString += "Password=" & GetKeyVal(tmpini, "Password", "User Info") & vbCrLf & vbCrLf
                iniString += "[Meeting Info]" & vbCrLf
                iniString += "UseTollFree=" & GetKeyVal(tmpini, "UseTollFree", "Meeting Info") & vbCrLf
                iniString += "SkypeNumer=" & GetKeyVal(tmpini, "SkypeNumer", "Meeting Info") & vbCrLf
                iniString += "SkypePrefix=" & GetKeyVal(tmpini, "SkypePrefix", "Meeting Info") & vbCrLf
                iniString += "Passcode=" & GetKeyVal(tmpini, "Passcode", "Meeting Info") & vbCrLf
                iniString += "HostID=" & GetKeyVal(tmpini, "HostID", "Meeting Info") & vbCrLf
                iniString += "ModeratorSkypeNumber=" & GetKeyVal(tmpini, "ModeratorSkypeNumber", "Meeting Info") & vbCrLf
                iniString += "ModeratorTelephoneNumber=" & GetKeyVal(tmpini, "ModeratorTelephoneNumber", "Meeting Info") & vbCrLf & vbCrLf
                iniString += "[Data]" & vbCrLf
                iniString += "Includenumbers=" & GetKeyVal(tmpini, "Includenumbers", "Data") & vbCrLf
                iniString += "Excludenumbers=" & GetKeyVal(tmpini, "Excludenumbers", "Data") & vbCrLf
                tmpini = Nothing
                ' Deleting first makes the following AppendText start on an empty file, so this is
                ' a full rewrite rather than an append.
                My.Computer.FileSystem.DeleteFile(AppPath & "\" & IniFileName)
                Dim sw As StreamWriter = File.AppendText(AppPath & "\" & IniFileName)
                sw.Write(iniString)
                sw.Close()
                sw = Nothing
            End If
            ' Opened after the rewrite, so _myIni always sees the normalized layout.
            _myIni = New IniFile(AppPath & "\" & IniFileName, True)
        End Sub
        ''' <summary>
        ''' Returns "" when INI is Nothing, when the key is missing, or when GetKey throws.
        ''' </summary>
        Public Function GetKeyVal(ByVal INI As IniFile, ByVal KeyName As String, ByVal SectionName As String) As String
            If INI IsNot Nothing Then
                Dim bufKey As Key = Nothing
                Try
                    bufKey = INI.GetKey(KeyName, SectionName)
                Catch ex As Exception
                End Try

                If bufKey IsNot Nothing Then
                    Return (bufKey.Value)
                Else
                    bufKey = Nothing
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        Public ReadOnly Property IniPath() As String
            Get
                Return AppPath & "\" & IniFileName
            End Get
        End Property

        Public Sub SaveUserInfo()
            _myIni.Save(IniPath)
        End Sub

        ''' <summary>
        ''' The getter refreshes _userName from the ini when the key exists, and otherwise returns
        ''' the last cached value. The setter changes only memory until SaveUserInfo runs.
        ''' </summary>
        Public Property UserName() As String
            Get
                _key = _myIni.GetKey("UserName", "User Info")
                If (_key IsNot Nothing) Then _userName = _key.Value.Trim
                Return _userName
            End Get
            Set(ByVal value As String)
                _userName = value
                _myIni.ChangeValue("UserName", "User Info", _userName)
            End Set
        End Property
        ''' <summary>
        ''' Same caching rule as UserName. ApplySettings stores the encrypted text here.
        ''' </summary>
        Public Property Password() As String
            Get
                _key = _myIni.GetKey("Password", "User Info")
                If (_key IsNot Nothing) Then _password = _key.Value.Trim
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                _myIni.ChangeValue("Password", "User Info", _password)
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the Includenumbers key of the "Data" section.
        ''' </summary>
        Public Property TollFreeNumber() As String
            Get

                _key = _myIni.GetKey("Includenumbers", "Data")
                If (_key IsNot Nothing) Then _tollFreeNumber = _key.Value.Trim
                Return _tollFreeNumber
            End Get
            Set(ByVal value As String)
                _tollFreeNumber = value
                _myIni.ChangeValue("Includenumbers", "Data", _tollFreeNumber)
            End Set
        End Property
        ''' <summary>
        ''' An empty value gives False, and so does a value CBool cannot parse, because the
        ''' exception is caught. A missing key returns the cached field, which starts as False.
        ''' </summary>
        Public Property UseTollFree() As Boolean
            Get
                Try
                    _key = _myIni.GetKey("UseTollFree", "Meeting Info")
                    If (_key IsNot Nothing) Then
                        If _key.Value.Trim.Length > 0 Then
                            _useTollFree = CBool(_key.Value.Trim)
                        Else
                            Return False
                        End If
                    End If
                    Return _useTollFree
                Catch ex As Exception
                    Return False
                End Try
            End Get
            Set(ByVal value As Boolean)
                _useTollFree = value
                _myIni.ChangeValue("UseTollFree", "Meeting Info", _useTollFree.ToString)
            End Set
        End Property

        ''' <summary>
        ''' Checks the cached fields, not the ini, so it writes only values that passed through the
        ''' UserName and Password properties. Both must be non-blank.
        ''' </summary>
        Public Sub SaveToRegistry()
            If (_userName.Trim <> "" And _password.Trim <> "") Then
                Using subKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(regKey)
                    subKey.SetValue("UserName", _userName.Trim)
                    subKey.SetValue("Password", _password.Trim)
                End Using
            End If
        End Sub
        Public Sub AddNewSection(ByVal name As String)
            _myIni.AddSection(name.Trim, False)
        End Sub
        Public Sub AddNewKey(ByVal name As String, ByVal value As String, ByVal sectionname As String)
            _myIni.AddKey(name.Trim, value.Trim, sectionname.Trim, False, Nothing)
        End Sub
        ''' <summary>
        ''' Any exception during the lookup counts as "not found".
        ''' </summary>
        Public Function IsSectionExists(ByVal name As String) As Boolean
            Try
                If _myIni.GetSection(name.Trim) IsNot Nothing Then Return True
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Any exception during the lookup counts as "not found", so ApplySettings then adds the
        ''' key.
        ''' </summary>
        Public Function IsKeyExists(ByVal name As String, ByVal sectionname As String) As Boolean
            Try
                If _myIni.GetKey(name.Trim, sectionname.Trim) IsNot Nothing Then Return True
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' The key, section and value are all trimmed before the change.
        ''' </summary>
        Public Sub ChangeValue(ByVal keyName As String, ByVal sectionname As String, ByVal newvalue As String)
            _myIni.ChangeValue(keyName.Trim, sectionname.Trim, newvalue.Trim)
        End Sub
#Region "IDisposable Support"
        ' To detect redundant calls to IDisposable
        Private disposedValue As Boolean = False
        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put clean-up code in Dispose(ByVal disposing As Boolean) below.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Later calls skip the release, but disposedValue is still set.
            If Not Me.disposedValue Then
                If disposing Then
                    ' Release the managed references.
                    _key = Nothing
                    ' After this, any property or method that touches _myIni throws
                    ' NullReferenceException.
                    _myIni = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

#End Region
    End Class

End Class
