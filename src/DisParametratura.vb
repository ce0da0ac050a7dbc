Imports System.Drawing.Drawing2D
Imports CubeOfficeAppCore

Module DisParametratura

    ''' <summary>
    ''' Parametratura selects the layout. 1 puts crosses and labels at every node. 2 puts crosses
    ''' everywhere but labels only on the outer ring. 3 puts both crosses and labels only on the
    ''' outer ring. 4 puts labels on the border plus the frame. 5 is 4 plus crosses inside the
    ''' frame.
    ''' </summary>
    Sub unused_DisegnaParametratura(ByVal gr As System.Drawing.Graphics)

        Dim ldet As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers()

        'Dichiarazione variabili
        Dim R2S As CalcR2S2D
        Dim DimX, DimY, CoAsseX, CoAsseY As Double
        Dim ColParam As Short
        Dim NumeroX, NumeroY As String
        Dim FiniX, FiniY As Double
        Dim CoordScrX, CoordScrY, CoordScrXF, CoordScrYF As Single
        Dim buffsize As SizeF

        'Richiesta dimensione font di parametratura e altri parametri
        R2S = AppReferences.RitoIntf.GetR2S2D()

        'Definizione variabili per descrizione parametratura
        Dim GrafParam As New System.Drawing.Drawing2D.GraphicsPath
        Dim NumFont As System.Drawing.Font
        Dim BrushParam As System.Drawing.SolidBrush
        Dim PenParam As System.Drawing.Pen

        ColParam = ldet.LayerByIndex(var_global.ParamLayer).Colore
        ' The font size scales with the view. For example, ParamDmFont 2500, CharFact 1,
        ' FattScreen 4 and UniMisDist 1 give 2500/1000*1*4/1 = 10.
        Dim NumFontSz As Single = CSng(var_global.ParamDmFont / 1000 * var_global.CharFact * R2S.FattScreen / AppShared.ModUniMeasure.UniMisDist)
        NumFont = New System.Drawing.Font(var_global.ParamNomeFont, NumFontSz, Drawing.FontStyle.Regular)
        BrushParam = New System.Drawing.SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColParam))
        PenParam = New System.Drawing.Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColParam))
        Try

        ' An empty or inverted extent draws nothing.
        If (var_global.ParamMinX >= var_global.ParamMaxX) Or (var_global.ParamMinY >= var_global.ParamMaxY) Then
            Exit Sub
        End If

        If var_global.Parametratura = 4 Or var_global.Parametratura = 5 Then
            ' CInt rounds to the nearest integer, so the grid is widened by one step on each side
            ' to be sure every multiple inside the extent is reached. For example, Min 123 with
            ' step 50 gives (2-1)*50 = 50, and Max 380 gives (8+1)*50 = 450. The later range tests
            ' drop the extra lines.
            FiniX = (CInt(var_global.ParamMinX / var_global.ParamPassoX) - 1) * var_global.ParamPassoX
            CoAsseX = (CInt(var_global.ParamMaxX / var_global.ParamPassoX) + 1) * var_global.ParamPassoX
            FiniY = (CInt(var_global.ParamMinY / var_global.ParamPassoY) - 1) * var_global.ParamPassoY
            CoAsseY = (CInt(var_global.ParamMaxY / var_global.ParamPassoY) + 1) * var_global.ParamPassoY
        Else
            ' Here the bounds are only rounded to the nearest multiple, so Min 123 with step 50
            ' gives 100 and the grid may start outside the extent. A zero step makes the division
            ' infinite or NaN, and CInt then throws OverflowException.
            FiniX = CInt(var_global.ParamMinX / var_global.ParamPassoX) * var_global.ParamPassoX
            CoAsseX = CInt(var_global.ParamMaxX / var_global.ParamPassoX) * var_global.ParamPassoX
            FiniY = CInt(var_global.ParamMinY / var_global.ParamPassoY) * var_global.ParamPassoY
            CoAsseY = CInt(var_global.ParamMaxY / var_global.ParamPassoY) * var_global.ParamPassoY
        End If
        If (var_global.Parametratura = 1) Or (var_global.Parametratura = 2) Or (var_global.Parametratura = 3) Then
            For DimX = FiniX To CoAsseX Step var_global.ParamPassoX

                'Calcolo coordinata x in mm su schermo
                CoordScrX = R2S.RealToScreenX(DimX)

                For DimY = FiniY To CoAsseY Step var_global.ParamPassoY

                    'Calcolo coordinata y in mm su schermo
                    CoordScrY = R2S.RealToScreenY(DimY)

                    'Verifica della visibilità del punto
                    If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                        'Memorizzazione punto in buffer di punti da inserire
                        If (var_global.Parametratura = 1) Or (var_global.Parametratura = 2) Then
                            ' Each cross has arms of half length ParamDmCroce/2 scaled by
                            ' FattScreen. CloseFigure keeps the two arms as separate figures so
                            ' DrawPath does not join them to the next cross.
                            GrafParam.AddLine(CSng(CoordScrX - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY, CSng(CoordScrX + (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY)
                            GrafParam.CloseFigure()
                            GrafParam.AddLine(CoordScrX, CSng(CoordScrY - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrX, CSng(CoordScrY + (var_global.ParamDmCroce / 2) * R2S.FattScreen))
                            GrafParam.CloseFigure()
                        End If
                        If (var_global.Parametratura = 3) Then
                            ' The outer ring is the set of nodes whose value lies within half a step
                            ' of the loop start or end bound.
                            If (Math.Abs(DimX - FiniX) < Math.Abs(var_global.ParamPassoX) / 2) Or (Math.Abs(DimX - CoAsseX) < Math.Abs(var_global.ParamPassoX) / 2) Or (Math.Abs(DimY - FiniY) < Math.Abs(var_global.ParamPassoY) / 2) Or (Math.Abs(DimY - CoAsseY) < Math.Abs(var_global.ParamPassoY) / 2) Then
                                GrafParam.AddLine(CSng(CoordScrX - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY, CSng(CoordScrX + (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY)
                                GrafParam.CloseFigure()
                                GrafParam.AddLine(CoordScrX, CSng(CoordScrY - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrX, CSng(CoordScrY + (var_global.ParamDmCroce / 2) * R2S.FattScreen))
                                GrafParam.CloseFigure()
                            End If
                        End If
                        ' Labels are skipped when the font would be too small or too large, but
                        ' the crosses are still drawn.
                        If NumFontSz > 0.8 And NumFontSz < 3000 Then
                            If (var_global.Parametratura = 2) Or (var_global.Parametratura = 3) Then
                                NumeroY = AppSharedCS.NumFormat.MyOutFormat(DimY, var_global.dec_coord, 0)
                                NumeroX = AppSharedCS.NumFormat.MyOutFormat(DimX, var_global.dec_coord, 0)
                                If (Math.Abs(DimX - FiniX) < Math.Abs(var_global.ParamPassoX) / 2) Or (Math.Abs(DimX - CoAsseX) < Math.Abs(var_global.ParamPassoX) / 2) Or (Math.Abs(DimY - FiniY) < Math.Abs(var_global.ParamPassoY) / 2) Or (Math.Abs(DimY - CoAsseY) < Math.Abs(var_global.ParamPassoY) / 2) Then
                                    ' The Y label is drawn right of the node and raised by
                                    ' NumFontSz/1.2. After the 270 rotation the X label uses the
                                    ' same offsets and reads vertically. ResetTransform clears
                                    ' both before the next node, and it also clears any transform
                                    ' already set on gr.
                                    gr.TranslateTransform(CoordScrX, CoordScrY)
                                    gr.DrawString(NumeroY, NumFont, BrushParam, CSng(var_global.ParamDmCroce / 1.8 * R2S.FattScreen), CSng(-NumFontSz / 1.2))
                                    gr.RotateTransform(270)
                                    gr.DrawString(NumeroX, NumFont, BrushParam, CSng(var_global.ParamDmCroce / 1.8 * R2S.FattScreen), CSng(-NumFontSz / 1.2))
                                    gr.ResetTransform()
                                End If
                            End If
                            If (var_global.Parametratura = 1) Then
                                NumeroY = AppSharedCS.NumFormat.MyOutFormat(DimY, var_global.dec_coord, 0)
                                NumeroX = AppSharedCS.NumFormat.MyOutFormat(DimX, var_global.dec_coord, 0)
                                gr.TranslateTransform(CoordScrX, CoordScrY)
                                gr.DrawString(NumeroY, NumFont, BrushParam, CSng(var_global.ParamDmCroce / 1.8 * R2S.FattScreen), CSng(-NumFontSz / 1.2))
                                gr.RotateTransform(270)
                                gr.DrawString(NumeroX, NumFont, BrushParam, CSng(var_global.ParamDmCroce / 1.8 * R2S.FattScreen), CSng(-NumFontSz / 1.2))
                                gr.ResetTransform()
                            End If
                        End If
                    End If
                Next DimY
            Next DimX
            ' All crosses are stroked with one call after both loops.
            gr.DrawPath(PenParam, GrafParam)
        End If

        If (var_global.Parametratura = 4) Or (var_global.Parametratura = 5) Then
            If NumFontSz > 0.8 And NumFontSz < 3000 Then
                'Riferimenti bordo X
                For DimX = FiniX To CoAsseX Step var_global.ParamPassoX

                    ' Only values inside the extent get a label, since the bounds were widened.
                    If (DimX >= var_global.ParamMinX) And (DimX <= var_global.ParamMaxX) Then

                        'Conversione stringa coordinata asse X
                        NumeroX = AppSharedCS.NumFormat.MyOutFormat(DimX, var_global.dec_coord, 0)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrX = R2S.RealToScreenX(DimX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrY = R2S.RealToScreenY(var_global.ParamMaxY)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrXF = R2S.RealToScreenX(DimX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrYF = R2S.RealToScreenY(var_global.ParamMaxY + var_global.ParamDmCroce / 2)

                        'Verifica della visibilità del punto
                        If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                            'Calcolo coordinata y in mm su schermo
                            CoordScrX = R2S.RealToScreenX(DimX) - NumFontSz / 1.2
                            ' Rotated 270 degrees, the text runs upward from just above the top
                            ' edge. The X shift by NumFontSz/1.2 moves it off the grid line.
                            CoordScrY = R2S.RealToScreenY(var_global.ParamMaxY + var_global.ParamDmCroce / 1.8)

                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.RotateTransform(270)
                            gr.DrawString(NumeroX, NumFont, BrushParam, 0, 0)
                            gr.ResetTransform()
                        End If

                        'Calcolo coordinata X in mm su schermo
                        CoordScrX = R2S.RealToScreenX(DimX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrY = R2S.RealToScreenY(var_global.ParamMinY)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrXF = R2S.RealToScreenX(DimX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrYF = R2S.RealToScreenY(var_global.ParamMinY - var_global.ParamDmCroce / 2)

                        'Verifica della visibilità del punto
                        If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                            'Richiesta dimensioni stringa
                            buffsize = gr.MeasureString(NumeroX, NumFont)

                            'Calcolo coordinata y in mm su schermo
                            CoordScrX = R2S.RealToScreenX(DimX) - NumFontSz / 1.2
                            ' The upward-running text starts one string width lower, so it ends
                            ' ParamDmCroce/1.8 below the bottom edge.
                            CoordScrY = R2S.RealToScreenY(var_global.ParamMinY - var_global.ParamDmCroce / 1.8) + buffsize.Width

                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.RotateTransform(270)
                            gr.DrawString(NumeroX, NumFont, BrushParam, 0, 0)
                            gr.ResetTransform()

                        End If

                    End If

                Next DimX

                'Riferimenti bordo Y
                For DimY = FiniY To CoAsseY Step var_global.ParamPassoY

                    If (DimY >= var_global.ParamMinY) And (DimY <= var_global.ParamMaxY) Then

                        'Conversione stringa coordinata asse Y
                        NumeroY = AppSharedCS.NumFormat.MyOutFormat(DimY, var_global.dec_coord, 0)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrX = R2S.RealToScreenX(var_global.ParamMaxX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrY = R2S.RealToScreenY(DimY)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrXF = R2S.RealToScreenX(var_global.ParamMaxX + var_global.ParamDmCroce / 2)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrYF = R2S.RealToScreenY(DimY)

                        'Verifica della visibilità del punto
                        If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                            'Calcolo coordinata y in mm su schermo
                            CoordScrX = R2S.RealToScreenX(var_global.ParamMaxX + var_global.ParamDmCroce / 1.8)
                            ' The right-hand labels start ParamDmCroce/1.8 outside the right edge.
                            CoordScrY = R2S.RealToScreenY(DimY) - NumFontSz / 1.2

                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.DrawString(NumeroY, NumFont, BrushParam, 0, 0)
                            gr.ResetTransform()
                        End If

                        'Calcolo coordinata X in mm su schermo
                        CoordScrX = R2S.RealToScreenX(var_global.ParamMinX)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrY = R2S.RealToScreenY(DimY)

                        'Calcolo coordinata X in mm su schermo
                        CoordScrXF = R2S.RealToScreenX(var_global.ParamMinX - var_global.ParamDmCroce / 2)

                        'Calcolo coordinata Y in mm su schermo
                        CoordScrYF = R2S.RealToScreenY(DimY)

                        'Verifica della visibilità del punto
                        If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                            'Richiesta dimensioni stringa
                            buffsize = gr.MeasureString(NumeroY, NumFont)

                            'Calcolo coordinata y in mm su schermo
                            CoordScrX = R2S.RealToScreenX(var_global.ParamMinX - var_global.ParamDmCroce / 1.8) - buffsize.Width
                            ' The left-hand labels are shifted left by their measured width so
                            ' they end ParamDmCroce/1.8 outside the left edge.
                            CoordScrY = R2S.RealToScreenY(DimY) - NumFontSz / 1.2

                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.DrawString(NumeroY, NumFont, BrushParam, 0, 0)
                            gr.ResetTransform()
                        End If
                    End If
                Next DimY
            End If
            'Calcolo coordinata X in mm su schermo
            CoordScrX = R2S.RealToScreenX(var_global.ParamMinX)

            'Calcolo coordinata Y in mm su schermo
            CoordScrY = R2S.RealToScreenY(var_global.ParamMinY)

            'Calcolo coordinata X in mm su schermo
            CoordScrXF = R2S.RealToScreenX(var_global.ParamMaxX)

            'Calcolo coordinata Y in mm su schermo
            CoordScrYF = R2S.RealToScreenY(var_global.ParamMaxY)

            'Memorizzazione rettangolo in buffer di punti da inserire
            gr.DrawRectangle(PenParam, CoordScrX, CoordScrYF, CoordScrXF - CoordScrX, CoordScrY - CoordScrYF)
            ' The frame is drawn whether or not labels were. GrafParam is still empty here, since
            ' the mode 1 to 3 branch did not run, so this path holds only the inner crosses.
            If (var_global.Parametratura = 5) Then
                'Riferimenti assi
                For DimX = FiniX To CoAsseX Step var_global.ParamPassoX

                    If (DimX >= var_global.ParamMinX) And (DimX <= var_global.ParamMaxX) Then

                        'Calcolo coordinata x in mm su schermo
                        CoordScrX = R2S.RealToScreenX(DimX)

                        For DimY = FiniY To CoAsseY Step var_global.ParamPassoY

                            If (DimY >= var_global.ParamMinY) And (DimY <= var_global.ParamMaxY) Then

                                'Calcolo coordinata y in mm su schermo
                                CoordScrY = R2S.RealToScreenY(DimY)

                                'Verifica della visibilità del punto
                                If CoordScrX >= -100 And CoordScrY >= -100 And CoordScrX <= R2S.vwpFinX + 101 And CoordScrY <= R2S.vwpFinY + 101 Then

                                    'Memorizzazione punto in buffer di punti da inserire
                                    GrafParam.AddLine(CSng(CoordScrX - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY, CSng(CoordScrX + (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrY)
                                    GrafParam.CloseFigure()
                                    GrafParam.AddLine(CoordScrX, CSng(CoordScrY - (var_global.ParamDmCroce / 2) * R2S.FattScreen), CoordScrX, CSng(CoordScrY + (var_global.ParamDmCroce / 2) * R2S.FattScreen))
                                    GrafParam.CloseFigure()
                                End If
                            End If

                        Next DimY
                    End If

                Next DimX
                gr.DrawPath(PenParam, GrafParam)
            End If
        End If

        Finally
        'Rilascio memoria
        NumFont.Dispose()
        BrushParam.Dispose()
        PenParam.Dispose()
        GrafParam.Dispose()
        End Try
    End Sub

End Module
