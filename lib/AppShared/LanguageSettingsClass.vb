Imports System.IO
Imports AppShared.LanguageIDs

Namespace AppShared

    ' The chosen language, kept as one "key=id" line in the shared ini file; other lines are left as they are.
    Public Class LanguageSettingsClass

        ''' <summary>
        ''' Stays empty until SetGlobalLanguageSettings is called.
        ''' </summary>
        Public Shared Property GlobalLanguageSettings As LanguageSettingsClass

        Private ReadOnly mIniFile As String
        Private ReadOnly mKey As String

        Public Sub New(ByVal inifile As String, ByVal keyprefix As String, ByVal versionmajor As Integer)
            mIniFile = inifile
            ' The version is part of the key. Prefix "X" with version 3 reads and writes the line
            ' "XLanguage3=<id>", and other versions keep their own lines.
            mKey = keyprefix & "Language" & versionmajor
        End Sub

        Public Shared Sub SetGlobalLanguageSettings(ByVal ls As LanguageSettingsClass)
            GlobalLanguageSettings = ls
        End Sub

        Public Function GetActiveLanguageID() As LanguageID
            If File.Exists(mIniFile) Then
                For Each line As String In File.ReadAllLines(mIniFile)
                    Dim value As Integer
                    ' The first line with the key and a whole-number value wins, and lines whose
                    ' value doesn't parse are passed over. No file, or no matching line, falls
                    ' back to ita.
                    If line.StartsWith(mKey & "=") AndAlso Integer.TryParse(line.Substring(mKey.Length + 1), value) Then
                        Return CType(value, LanguageID)
                    End If
                Next
            End If
            Return LanguageID.ita
        End Function

        Public Sub WriteOnFileLang(ByVal lang As LanguageID)
            Dim lines As New List(Of String)
            If File.Exists(mIniFile) Then
                lines.AddRange(File.ReadAllLines(mIniFile))
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(mIniFile))
            End If
            ' Drops every earlier line for the key, duplicates included, and the new line goes at
            ' the end of the file.
            lines.RemoveAll(Function(l) l.StartsWith(mKey & "="))
            lines.Add(mKey & "=" & CInt(lang))
            File.WriteAllLines(mIniFile, lines)
        End Sub

    End Class

End Namespace
