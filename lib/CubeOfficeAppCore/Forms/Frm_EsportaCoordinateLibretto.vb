Imports System.Globalization

Namespace CubeOfficeAppCore

    ' Writes the selected survey points to a file for the instrument, in the format named by
    ' TipoOperazione: Leica GSI-16 or GSI-8 (words 11, 81, 82, 83 in mm), RW5 (SP records) or CSV.
    Public Class Frm_EsportaCoordinateLibretto
        Inherits Dialogo

        Public TipoOperazione As String = ""
        Private txtFile As New TextBox With {.Width = 320}

        Public Sub New()
            Text = "Esporta coordinate"
            Dim btnSfoglia As New Button With {.Text = "...", .AutoSize = True}
            Dim pannello As New FlowLayoutPanel With {.AutoSize = True}
            pannello.Controls.AddRange({txtFile, btnSfoglia})
            Riga("File", pannello)
            AddHandler btnSfoglia.Click, AddressOf Sfoglia
        End Sub

        ''' <summary>
        ''' The extension drives both the save dialog and the check in Conferma; any TipoOperazione
        ''' not listed here gives "".
        ''' </summary>
        Private Function Estensione() As String
            Select Case TipoOperazione
                Case "expgsi16", "expgsi8" : Return "gsi"
                Case "expr2plusrw5" : Return "rw5"
                Case "expr2wcsv" : Return "csv"
            End Select
            Return ""
        End Function

        Private Sub Sfoglia(sender As Object, e As EventArgs)
            ' For GSI the filter reads "GSI|*.gsi" and the default extension is gsi.
            Using d As New SaveFileDialog With {.InitialDirectory = var_global.CartellaLavoroAttuale, .DefaultExt = Estensione(), .Filter = Estensione().ToUpper & "|*." & Estensione()}
                If d.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = d.FileName
            End Using
        End Sub

        Protected Overrides Function Conferma() As Boolean
            If Estensione() = "" Then
                MessageBox.Show("Formato di esportazione non disponibile.", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            ' A blank path refuses OK without any message.
            If txtFile.Text.Trim = "" Then Return False
            Dim righe As New List(Of String)
            Dim pts = var_global.getActiveDocument().GetPuntiTopo()
            For i = 1 To pts.GetCount()
                Dim p = pts.PointByIndex(i)
                ' n counts only exported points, so numbering runs 1, 2, 3 with no gaps for
                ' deleted or unselected ones.
                If Not p.IsDeleted() AndAlso p.Sel Then righe.Add(RigaFile(TipoOperazione, righe.Count + 1, p.Nome, p.Pos.x, p.Pos.y, p.Pos.z, p.Code))
            Next
            ' The CSV header is inserted after the loop, so it does not shift the point numbering.
            If TipoOperazione = "expr2wcsv" Then righe.Insert(0, "Nome,E,N,Z,Codice")
            IO.File.WriteAllLines(txtFile.Text, righe, System.Text.Encoding.Default)
            Return True
        End Function

        Public Shared Function RigaFile(formato As String, n As Integer, nome As String, x As Double, y As Double, z As Double, codice As String) As String
            ' Invariant culture keeps a dot as decimal sign whatever the system settings.
            Dim inv = CultureInfo.InvariantCulture
            Select Case formato
                Case "expgsi16", "expgsi8"
                    Dim l As Integer = If(formato = "expgsi16", 16, 8)
                    Dim parola = Function(wi As String, dato As String) As String
                                     ' Data are left-padded with zeros and cut to their last l
                                     ' characters, so a name longer than l loses its leading
                                     ' characters.
                                     Return wi & "+" & Strings.Right(dato.PadLeft(l, "0"c), l)
                                 End Function
                    Dim mm = Function(wi As String, v As Double) As String
                                 ' Values become whole millimetres with the sign written apart,
                                 ' e.g. x = -12.3456 m gives 12346 and, in GSI-8, the word
                                 ' "81..10-00012346".
                                 Dim s = Math.Abs(Math.Round(v * 1000)).ToString("0", inv)
                                 Return wi & If(v < 0, "-", "+") & Strings.Right(s.PadLeft(l, "0"c), l)
                             End Function
                    ' GSI-16 lines start with "*"; word 11 joins a four-digit point number with
                    ' the name, e.g. n 1 and name "P1" in GSI-8 give "110001+000000P1".
                    Return If(l = 16, "*", "") & parola("11" & n.ToString("0000"), nome) & " " & mm("81..10", x) & " " & mm("82..10", y) & " " & mm("83..10", z) & " "
                Case "expr2plusrw5"
                    ' RW5 writes y after N and x after E; the CSV branch below keeps x, y, z in
                    ' the order of its E,N,Z header.
                    Return "SP,PN" & nome & ",N " & y.ToString("0.0000", inv) & ",E " & x.ToString("0.0000", inv) & ",EL" & z.ToString("0.0000", inv) & ",--" & codice
                Case Else
                    Return nome & "," & x.ToString("0.0000", inv) & "," & y.ToString("0.0000", inv) & "," & z.ToString("0.0000", inv) & "," & codice
            End Select
        End Function
    End Class

End Namespace
