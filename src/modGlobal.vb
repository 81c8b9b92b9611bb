Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Public Module modGlobal
    ''' <summary>
    ''' The folder of the running assembly. The INI and trace files are placed here, and the tests
    ''' expect the form to store this value as Path under regKey.
    ''' </summary>
    Public ReadOnly AppPath As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
    Public Const IniFileName As String = "ValtaLix.ini"
    Public Const TraceFileName As String = "ValtaLix.log"
    Public Const regKey As String = "Software\ValtaLix"

    ' Fixed-size buffers: frmLogin_Load pads them; a result ends at its first vbNullChar.
    Public strPass As String = ""
    Public strEncrypt As String = ""
    Public strDecrypt As String = ""

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Public Function ShellExecute(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    End Function

    Public Sub AddTrace(ByVal message As String)
        ' Appends one timestamped line per call and creates the file when it is missing. A failed
        ' write throws to the caller.
        IO.File.AppendAllText(AppPath & "\" & TraceFileName, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & vbCrLf)
    End Sub

    Public Sub AddTrace(ByVal ex As Exception, ByVal message As String)
        ' The two texts are joined with nothing between them, so the message needs its own
        ' trailing space or separator.
        AddTrace(message & ex.Message)
    End Sub

    ' Encrypts strPass for the current user into strEncrypt, which it returns.
    Public Function encryptPWD() As String
        Dim data As Byte() = Text.Encoding.UTF8.GetBytes(strPass)
        ' Uses DPAPI with CurrentUser scope, so only the same Windows user can unprotect the
        ' bytes. The Base64 text gets a vbNullChar appended, so it ends like the other buffers.
        strEncrypt = Convert.ToBase64String(ProtectedData.Protect(data, Nothing, DataProtectionScope.CurrentUser)) & vbNullChar
        Return strEncrypt
    End Function
End Module
