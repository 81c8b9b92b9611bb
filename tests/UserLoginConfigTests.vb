Imports System.IO
Imports ValtaLix
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class UserLoginConfigTests
    ''' <summary>
    ''' Builds the same path the form uses. The tests share this file and the registry key, so the
    ''' assembly attribute turns off parallel runs.
    ''' </summary>
    Public Shared ReadOnly IniPath As String = AppPath & "\" & IniFileName

    <Fact>
    Public Sub NewConfigCreatesIniFileWithDefaultSections()
        File.Delete(IniPath)
        ' The file is read while the config is still open, so it must have been written by the
        ' constructor itself.
        Using config As New frmLogin.UserLoginConfig
            Dim text As String = File.ReadAllText(IniPath)
            Assert.Contains("[User Info]" & vbCrLf & "UserName=" & vbCrLf, text)
            Assert.Contains("[Meeting Info]", text)
            Assert.Contains("ModeratorSkypeNumber=456", text)
            Assert.Contains("[Data]" & vbCrLf & "Includenumbers=", text)
        End Using
    End Sub

    <Fact>
    Public Sub SecondConfigRewritesFileKeepingValues()
        ' Only some keys are given. The password value ends in "==" to check the split at the
        ' first "=". The config must keep these values and add each missing key empty, such as
        ' "SkypeNumer=".
        File.WriteAllText(IniPath, "[User Info]" & vbCrLf & "UserName=jsmith" & vbCrLf & "Password=AQID+/w==" & vbCrLf &
                          "[Meeting Info]" & vbCrLf & "UseTollFree=True" & vbCrLf & "[Data]" & vbCrLf & "Includenumbers=800, 801" & vbCrLf)
        Using config As New frmLogin.UserLoginConfig
            Assert.Equal("jsmith", config.UserName)
            Assert.Equal("AQID+/w==", config.Password)
            Assert.True(config.UseTollFree)
            Assert.Equal("800, 801", config.TollFreeNumber)
            Assert.Contains("SkypeNumer=" & vbCrLf, File.ReadAllText(IniPath))
        End Using
    End Sub

    <Fact>
    Public Sub DataAndDATAAreOneSection()
        File.Delete(IniPath)
        Using config As New frmLogin.UserLoginConfig
            ' Lookups ignore case, so "DATA" finds [Data] and "includenumbers" finds
            ' Includenumbers.
            Assert.True(config.IsSectionExists("DATA"))
            Assert.True(config.IsKeyExists("includenumbers", "DATA"))
            config.ChangeValue("Includenumbers", "DATA", "8005550111")
            config.SaveUserInfo()
            Assert.Equal("8005550111", config.TollFreeNumber)
        End Using
        Dim text As String = File.ReadAllText(IniPath)
        ' The first and last case-insensitive matches being the same position proves that saving
        ' left exactly one Data header.
        Assert.Equal(text.IndexOf("[Data]", StringComparison.OrdinalIgnoreCase), text.LastIndexOf("[Data]", StringComparison.OrdinalIgnoreCase))
        Assert.Contains("Includenumbers=8005550111", text)
    End Sub
End Class
