Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ' Moves the survey points (all or the selected ones) by a typed DX, DY, DZ; the old positions
    ' go to an undo record 54. Modifica tells the caller to redraw.
    Public Class frm_traslaPunti
        Inherits Dialogo

        ''' <summary>
        ''' True only when the counter ar ends above zero; it stays False on a null shift, where
        ''' Conferma returns before touching any point.
        ''' </summary>
        Public Modifica As Boolean
        ''' <summary>
        ''' The window id passed to New, written into the undo record right after the record code.
        ''' </summary>
        Private mFinestra As AppWindowIDs.ActiveWindowEnum
        Private txtDx As New TextBox With {.Text = "0"}
        Private txtDy As New TextBox With {.Text = "0"}
        Private txtDz As New TextBox With {.Text = "0"}
        Private chkSel As New CheckBox With {.Text = "Solo i punti selezionati", .AutoSize = True}

        Public Sub New(ByVal finestra As AppWindowIDs.ActiveWindowEnum)
            mFinestra = finestra
            Text = "Trasla punti"
            Riga("DX (" & AppShared.ModUniMeasure.UnitDistSymb & ")", txtDx)
            Riga("DY (" & AppShared.ModUniMeasure.UnitDistSymb & ")", txtDy)
            Riga("DZ (" & AppShared.ModUniMeasure.UnitDistSymb & ")", txtDz)
            RigaIntera(chkSel)
        End Sub

        Protected Overrides Function Conferma() As Boolean
            ' All three boxes must hold valid numbers, otherwise Conferma returns False and
            ' nothing is moved.
            If Not (NumeroValido(txtDx.Text) And NumeroValido(txtDy.Text) And NumeroValido(txtDz.Text)) Then Return False
            ' Each offset is converted from the display unit to meters, the unit in which the
            ' positions are then shifted.
            Dim d As New co3d(AppShared.ModUniMeasure.ValueFromLocalUnittoMeter(txtDx), AppShared.ModUniMeasure.ValueFromLocalUnittoMeter(txtDy), AppShared.ModUniMeasure.ValueFromLocalUnittoMeter(txtDz))
            ' A null shift confirms without opening the undo file, so no empty undo record is
            ' written.
            If d.x = 0 And d.y = 0 And d.z = 0 Then Return True
            Dim pts = var_global.getActiveDocument().GetPuntiTopo()
            var_global.ReindirFileUndo()
            ' Two Shorts of 2 bytes each (code and window) bring the stream to byte 4; the Seek
            ' below skips 4 more bytes as a slot for the count, filled in after the loop.
            var_global.MemUndo.Write(CShort(54))
            var_global.MemUndo.Write(CShort(mFinestra))
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Current)
            ' ar is handed to DoMemorizzaDatiUndoPuntiTopo with each moved point; its final value
            ' goes into the reserved slot and decides Modifica.
            Dim ar As Integer = 0
            ' Points are indexed from 1 to GetCount; deleted ones are never moved.
            For i = 1 To pts.GetCount()
                Dim pt = pts.PointByIndex(i)
                ' With the check box cleared every live point moves, with it ticked only the
                ' selected ones; the undo data is saved before AddFixedCoords so it holds the old
                ' position.
                If Not pt.IsDeleted() AndAlso (pt.Sel Or Not chkSel.Checked) Then
                    AppReferences.RitoIntf.DoMemorizzaDatiUndoPuntiTopo(ar, pt, i)
                    pt.AddFixedCoords(False, New co3d(pt.Pos.x + d.x, pt.Pos.y + d.y, pt.Pos.z + d.z))
                End If
            Next
            ' Back to byte 4, just after the two Shorts, to overwrite the reserved slot with the
            ' final ar before the file is closed.
            var_global.MemUndo.Seek(4, IO.SeekOrigin.Begin)
            var_global.MemUndo.Write(ar)
            var_global.MemUndo.Close()
            Modifica = ar > 0
            Return True
        End Function
    End Class

    ' Sets the rounding (kept in vertex X 0, 0.5 when made) of the selected curves.
    Public Class frm_RegCurve
        Inherits Dialogo

        Private txtValore As New TextBox With {.Text = "0.5"}

        Public Sub New()
            Text = "Arrotondamento curve"
            StartPosition = FormStartPosition.Manual
            Riga("Arrotondamento (0-1)", txtValore)
        End Sub

        Protected Overrides Function Conferma() As Boolean
            Dim v As Double = Numero(txtValore.Text)
            ' Accepts 0 < v <= 1: zero and negatives are refused, 1 is allowed; bad input shows
            ' message 2809 and returns False.
            If Not NumeroValido(txtValore.Text) OrElse v <= 0 OrElse v > 1 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(2809), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Dim ents = var_global.getActiveDocument().GetEntDisPianta()
            For i = 1 To ents.GetCount()
                Dim ent As Disegno = ents.EntDisPiantaByIndex(i)
                ' Only selected graphic curves are changed; other selected entities keep their
                ' selection.
                If ent.Sel AndAlso ent.Tipo = EntityTypeEnum.CurveGrafica Then
                    ent.SetVertexX(0, v)
                    ' Each changed curve is deselected, so a second confirm does not touch it
                    ' again.
                    ent.Sel = False
                End If
            Next
            ' Graphics are regenerated once, after every curve has been set.
            AppReferences.RitoIntf.DoRigeneraGrafica(False)
            Return True
        End Function
    End Class

    ' Options of the profiles drawn along the chosen lines; the caller reads the root name and
    ' what is intersected.
    Public Class frm_ImpostaProfilo
        Inherits Dialogo

        Public ckb_primopunto As New CheckBox With {.Text = "Primo punto", .AutoSize = True, .Checked = True}
        Public ckb_ultimopunto As New CheckBox With {.Text = "Ultimo punto", .AutoSize = True, .Checked = True}
        Public ckb_puntisututteintersezioni As New CheckBox With {.Text = "Punti su tutte le intersezioni", .AutoSize = True}
        Public ckb_verticicatena As New CheckBox With {.Text = "Vertici della catena", .AutoSize = True}
        Public rdb_intersecatutto As New RadioButton With {.Text = "Interseca modello ed entità del disegno", .AutoSize = True}
        ''' <summary>
        ''' Checked by default, so rdb_intersecatutto, which the caller reads, stays False unless
        ''' the user picks it.
        ''' </summary>
        Private rdbModello As New RadioButton With {.Text = "Interseca solo il modello del terreno", .AutoSize = True, .Checked = True}
        ''' <summary>
        ''' Label and box start hidden; the caller may show them when a root name is wanted.
        ''' </summary>
        Public lbl_radice As New Label With {.Text = "Nome radice dei profili", .AutoSize = True, .Visible = False}
        Public txt_nomeRadice As New TextBox With {.Width = 200, .Visible = False}

        Public Sub New()
            Text = "Imposta profilo"
            For Each c As Control In {ckb_primopunto, ckb_ultimopunto, ckb_puntisututteintersezioni, ckb_verticicatena, rdbModello, rdb_intersecatutto}
                RigaIntera(c)
            Next
            Dim r As New FlowLayoutPanel With {.AutoSize = True}
            r.Controls.AddRange({lbl_radice, txt_nomeRadice})
            RigaIntera(r)
        End Sub

        Protected Overrides Function Conferma() As Boolean
            ' With the name box hidden OK always passes; when it is shown, a blank or spaces-only
            ' name returns False.
            Return Not txt_nomeRadice.Visible OrElse txt_nomeRadice.Text.Trim <> ""
        End Function
    End Class

    ' The fieldbook scheme's options: which links are shown and their colours (colour table indices).
    Public Class frm_SchemaLibretto
        Inherits Dialogo

        Private mOpzioni As OpzioniSchemaLibretto
        Private chkGPS As New CheckBox With {.Text = "Collegamenti GPS", .AutoSize = True}
        Private chkPolare As New CheckBox With {.Text = "Collegamenti polari", .AutoSize = True}
        ''' <summary>
        ''' Colour indices run 0 to 255 (Minimum keeps the control's default 0); an option value
        ''' outside that range makes the Value assignment in New throw.
        ''' </summary>
        Private numGPS As New NumericUpDown With {.Maximum = 255}
        Private numAvanti As New NumericUpDown With {.Maximum = 255}
        Private numOrient As New NumericUpDown With {.Maximum = 255}

        Public Sub New(ByVal opzioni As OpzioniSchemaLibretto)
            mOpzioni = opzioni
            Text = "Schema libretto"
            RigaIntera(chkGPS)
            RigaIntera(chkPolare)
            Riga("Colore collegamenti GPS", numGPS)
            Riga("Colore stazione-punto", numAvanti)
            Riga("Colore punti di orientamento", numOrient)
            chkGPS.Checked = opzioni.visualizzaCollegamentiGPS
            chkPolare.Checked = opzioni.visualizzaCollegamentiPolare
            numGPS.Value = opzioni.ColoreGPS
            numAvanti.Value = opzioni.Colorestazioneavanti
            numOrient.Value = opzioni.Colorepuntoorientamento
        End Sub

        ''' <summary>
        ''' The options object given to New receives the choices only here, with the colours
        ''' narrowed back to Short.
        ''' </summary>
        Protected Overrides Function Conferma() As Boolean
            mOpzioni.visualizzaCollegamentiGPS = chkGPS.Checked
            mOpzioni.visualizzaCollegamentiPolare = chkPolare.Checked
            mOpzioni.ColoreGPS = CShort(numGPS.Value)
            mOpzioni.Colorestazioneavanti = CShort(numAvanti.Value)
            mOpzioni.Colorepuntoorientamento = CShort(numOrient.Value)
            Return True
        End Function
    End Class

End Namespace
