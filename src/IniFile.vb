Namespace IniConfigration

    ' A plain INI file: [Section] lines and Key=Value lines. Section and key names compare
    ' without regard to case, as in Windows INI files.
    Public Class IniFile
        ''' <summary>
        ''' Sections are kept in the order they were first added, and Save writes them in that
        ''' order. Every lookup scans this list for the first name that matches after trimming,
        ''' ignoring case.
        ''' </summary>
        Private _sections As New List(Of Section)

        ''' <summary>
        ''' When loadFile is False or no file exists at path, the object starts empty. Each line is
        ''' trimmed first. A repeated header, such as [DATA] after [Data], reopens the existing
        ''' section instead of adding a second one. Lines before any header and lines without "="
        ''' are dropped, and a repeated key overwrites the earlier value.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal loadFile As Boolean)
            If loadFile = False OrElse IO.File.Exists(path) = False Then Return
            Dim current As Section = Nothing
            For Each line As String In IO.File.ReadAllLines(path)
                line = line.Trim
                If line.StartsWith("[") And line.EndsWith("]") Then
                    current = AddSection(line.Substring(1, line.Length - 2), False)
                ElseIf current IsNot Nothing And line.Contains("=") Then
                    Dim pos As Integer = line.IndexOf("=")
                    ' Splits at the first "=" only, so "Password=AQID+/w==" keeps "AQID+/w==" as
                    ' the value. The two parts are not trimmed, so "Key = v" stores the name "Key
                    ' " and the value " v". GetKey still finds that key because it trims names
                    ' when comparing.
                    AddKey(line.Substring(0, pos), line.Substring(pos + 1), current.Name, True, current)
                End If
            Next
        End Sub

        Public Function GetSection(ByVal name As String) As Section
            Return _sections.Find(Function(s) String.Equals(s.Name.Trim, name.Trim, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetKey(ByVal keyName As String, ByVal sectionName As String) As Key
            Dim sec As Section = GetSection(sectionName)
            If sec Is Nothing Then Return Nothing
            ' Returns Nothing when either the section or the key is missing.
            Return sec.Keys.Find(Function(k) String.Equals(k.Name.Trim, keyName.Trim, StringComparison.OrdinalIgnoreCase))
        End Function

        ' Returns the section of that name; a new, empty one where it is missing or replace is True.
        Public Function AddSection(ByVal name As String, ByVal replace As Boolean) As Section
            Dim sec As Section = GetSection(name)
            If sec IsNot Nothing And replace = False Then Return sec
            ' Replacing drops the old section with all its keys, and the new one is appended, so
            ' that section moves to the end of the saved file.
            If sec IsNot Nothing Then _sections.Remove(sec)
            sec = New Section(name)
            _sections.Add(sec)
            Return sec
        End Function

        ' Adds the key to the section given, or to the one named when that is Nothing; an existing
        ' key keeps its value unless replace is True.
        Public Function AddKey(ByVal keyName As String, ByVal value As String, ByVal sectionName As String, ByVal replace As Boolean, ByVal sec As Section) As Key
            If sec Is Nothing Then sec = AddSection(sectionName, False)
            ' Looks the key up by sec.Name, which resolves to the first section of that name, so
            ' the loading path and the by-name path add to the same section.
            Dim k As Key = GetKey(keyName, sec.Name)
            If k Is Nothing Then
                k = New Key(keyName)
                sec.Keys.Add(k)
            ElseIf replace = False Then
                Return k
            End If
            ' An existing key keeps its position and its stored spelling, so
            ' ChangeValue("includenumbers", ...) on a loaded Includenumbers key still saves as
            ' "Includenumbers=".
            k.Value = value
            Return k
        End Function

        Public Sub ChangeValue(ByVal keyName As String, ByVal sectionName As String, ByVal value As String)
            AddKey(keyName, value, sectionName, True, Nothing)
        End Sub

        ''' <summary>
        ''' Rewrites the whole file with a blank line between sections and CRLF after every line.
        ''' Names are written as first stored and values are written unescaped, so the spellings
        ''' from a loaded file survive a load and save.
        ''' </summary>
        Public Sub Save(ByVal path As String)
            Dim text As New Text.StringBuilder
            For Each sec As Section In _sections
                If text.Length > 0 Then text.Append(vbCrLf)
                text.Append("[" & sec.Name & "]" & vbCrLf)
                For Each k As Key In sec.Keys
                    text.Append(k.Name & "=" & k.Value & vbCrLf)
                Next
            Next
            IO.File.WriteAllText(path, text.ToString)
        End Sub
    End Class

    Public Class Section
        Public ReadOnly Name As String
        Public ReadOnly Keys As New List(Of Key)

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class Key
        Public ReadOnly Name As String
        ''' <summary>
        ''' Starts as "", so a key created without a value saves as "Key=".
        ''' </summary>
        Public Value As String = ""

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace
