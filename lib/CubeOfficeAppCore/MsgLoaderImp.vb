Imports System.IO
Imports AppShared
Imports AppShared.LanguageIDs

Namespace CubeOfficeAppCore

    ' The message catalogue: Messages.tsv beside the program, one line per id: id, then one text per language
    ' column named in the header line. Id 0 holds each language's own name. "\n" in a text is a line break.
    Public Class MsgLoaderImp

        Public Const CatalogueFile As String = "Messages.tsv"

        ''' <summary>
        ''' Each array holds one text per column, in the order of mColumns, so the two must change
        ''' together; it is Nothing until the first Load, which uses it as its loaded mark.
        ''' </summary>
        Private Shared mTexts As Dictionary(Of Integer, String())
        Private Shared mColumns As List(Of LanguageID)
        Private Shared mLanguage As LanguageID = LanguageID.ita

        Private Shared Sub Load()
            ' Later calls return here, so once loaded the file is not read again.
            If mTexts IsNot Nothing Then Return
            Dim folder As String = Path.GetDirectoryName(GetType(MsgLoaderImp).Assembly.Location)
            Dim lines() As String = File.ReadAllLines(Path.Combine(folder, CatalogueFile))
            Dim columns As New List(Of LanguageID)
            ' The header's first field names the id column and is skipped; each other field must
            ' be a LanguageID name or Enum.Parse throws. Example: "id, ita, eng" gives the columns
            ' ita, eng.
            For Each code As String In lines(0).Split(ControlChars.Tab).Skip(1)
                columns.Add(CType([Enum].Parse(GetType(LanguageID), code), LanguageID))
            Next
            Dim texts As New Dictionary(Of Integer, String())
            For i As Integer = 1 To lines.Length - 1
                If lines(i) = "" Then Continue For
                Dim f() As String = lines(i).Split(ControlChars.Tab)
                Dim row(columns.Count - 1) As String
                For c As Integer = 0 To columns.Count - 1
                    ' A line with fewer fields leaves the missing texts Nothing: "5, Ciao" with
                    ' two columns gives Ciao and Nothing.
                    If c + 1 < f.Length Then row(c) = f(c + 1).Replace("\n", vbCrLf)
                Next
                ' A repeated id keeps the text of the last line with that id.
                texts(CInt(f(0))) = row
            Next
            ' Both are stored only after the whole file is parsed, so a failing read or parse
            ' leaves mTexts Nothing and the next call tries again.
            mColumns = columns
            mTexts = texts
        End Sub

        Public Shared Sub SelectLanguage(ByVal langID As LanguageID)
            mLanguage = langID
        End Sub

        ' Unknown ids give "#id", which neither matches a typed command nor hides the gap on screen.
        Public Shared Function GetMsg(ByVal id As Integer) As String
            Load()
            Dim row() As String = Nothing
            If Not mTexts.TryGetValue(id, row) Then Return "#" & id
            Dim c As Integer = mColumns.IndexOf(mLanguage)
            ' An empty text, or a language with no column, falls back to the ita column; If turns
            ' Nothing there into "".
            If c >= 0 AndAlso Not String.IsNullOrEmpty(row(c)) Then Return row(c)
            Return If(row(mColumns.IndexOf(LanguageID.ita)), "")
        End Function

        Public Shared Function GetAvailableLanguages() As List(Of AppShared.LanguageIDs.LanguageRec)
            Load()
            Dim list As New List(Of AppShared.LanguageIDs.LanguageRec)
            For c As Integer = 0 To mColumns.Count - 1
                list.Add(New AppShared.LanguageIDs.LanguageRec With {.languageId = mColumns(c), .languageName = mTexts(0)(c)})
            Next
            Return list
        End Function

    End Class

    Public Enum MsgLoaderCodes
        AppComm_RotraslaComd = 2544
        appCubeOffice = 2800
        wndPostprocess_WarningLosingAnalysis = 2801
    End Enum

End Namespace
