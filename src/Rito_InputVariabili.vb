' Applies a value typed at Rito's command line to whichever system variable the command state is
' waiting for. The pending variable, kept in rito.CmdIS.VarCmdP as "var" joined to a message-table
' string, picks one branch. Each branch either parses StriCmd as a number or matches it against
' localized on/off or option words, then writes the result into fields of rito, module-level
' globals or My.Settings. Where the display depends on the value, the branch also restyles a
' status label or calls RigeneraGrafica. Rejected numbers show a warning box and leave the old
' value in place. Paths that reach the end restore the instruction label and call MemToStd, while
' branches that Exit Sub return before those two steps.
Option Strict Off
Option Explicit On

Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.MsgLoaderImp
Imports AppShared


Module Rito_InputVariabili

    'porta in esecuzione il comando di modifica variabili interno a Rito
    Public Sub InputVariabili(ByVal StriCmd As String)
        ' Inside the With block, .VarCmdP and .IstruzMem are read from rito.CmdIS, the command
        ' state that recorded which variable the user was asked to enter.
        With rito.CmdIS

            ' Shared scratch value for the numeric branches. Each one fills it with Val after
            ' turning commas into periods, so "12,5" and "12.5" both read as 12.5.
            Dim ValCmdNum As Double

            ' Every Case label is "var" followed by a localized message, so the match follows the
            ' active language. If no label matches, nothing is set, but the label restore and
            ' MemToStd after the Select still run.
            Select Case (.VarCmdP) 'se siamo in attesa del valore delle costanti di sistema

                Case "var" & MsgLoaderImp.GetMsg(1448) '= VALORE MESSAGGI: Modo Ortogonale "Ortho"
                    ' Toggle pattern used by several branches: the on word sets the flag and
                    ' darkens the status label, the off word clears it and restores the inactive
                    ' colours. Any other text changes nothing.
                    If StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.Ortho = True
                        rito.LblOrto.BackColor = SystemColors.ControlDarkDark
                        rito.LblOrto.ForeColor = SystemColors.ControlLightLight
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        rito.Ortho = False
                        rito.LblOrto.BackColor = SystemColors.GradientInactiveCaption
                        rito.LblOrto.ForeColor = SystemColors.ControlText
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1443) '= VALORE MESSAGGI: Rotazione assi cartesiani "AngBase"
                    ' Val reads only the leading numeric part, so "45deg" gives 45, and blank
                    ' input gives 0, which passes this range check.
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    If ValCmdNum < 0 Or ValCmdNum >= 400 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2370), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        ' The value is converted by UAngToRad and stored with its sign flipped, so
                        ' a positive entry yields a negative RotazAssi. An entry of 0 stays 0.
                        rito.RotazAssi = UAngToRad(ValCmdNum) * -1
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2371) 'Classe oggetto
                    ' Both icon choices redraw and then Exit Sub, so the instruction label restore
                    ' and MemToStd at the end are skipped on these paths. Text matching neither
                    ' choice falls through to them.
                    If StriCmd = MsgLoaderImp.GetMsg(1618) Then '= VALORE MESSAGGI: Icona rotazione assi cartesiani "IconaAngBase"
                        rito.IconaAssi = True
                        rito.RigeneraGrafica(False)
                        Exit Sub
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(1619) Then '= VALORE MESSAGGI: Icona rotazione esterna assi cartesiani "IconaInterna"
                        rito.IconaAssi = False
                        rito.RigeneraGrafica(False)
                        Exit Sub
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1444) '= VALORE MESSAGGI: Dimensione Cursore "CursSize"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    If ValCmdNum < 1 Or ValCmdNum > 100 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2372), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        ' Convert.ToInt16 on a Double rounds half to even, so 2.5 becomes 2 and
                        ' 3.5 becomes 4. The 1 to 100 check above keeps the value within Int16
                        ' range.
                        rito.DimCursore = Convert.ToInt16(ValCmdNum)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1446) '= VALORE MESSAGGI: Colore Sfondo Grafica "BkColor"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' An index outside 0 to 255 is ignored with no warning, unlike most numeric
                    ' branches. A fractional value is rounded by Convert.ToInt16 before it is used
                    ' as a colour-table index.
                    If ValCmdNum >= 0 And ValCmdNum <= 255 Then
                        ColorMng.SfondoGrafica = Convert.ToInt16(ValCmdNum)
                        ' ColorTable(7) is reassigned before the background is read from the
                        ' table, so it contrasts with the background: white when the background
                        ' index is 0, black otherwise. If the user picks 7 itself, that entry has
                        ' just become black, so the background turns black.
                        If ColorMng.SfondoGrafica = 0 Then
                            GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.White
                        Else
                            GlobalColorTable.GlobalColorTable.ColorTable(7) = Color.Black
                        End If
                        ' The 2D and 3D drawing surfaces take the same table colour, so both views
                        ' share one background.
                        rito.mCAD2DWindow.PicCADPianta.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColorMng.SfondoGrafica)
                        rito.mCAD3DWindow.PicCAD3D.BackColor = GlobalColorTable.GlobalColorTable.ColorTable(ColorMng.SfondoGrafica)
                        rito.RigeneraGrafica(False)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2373) 'Riempimento Poligoni 
                    ' Fill on and fill off both redraw and then Exit Sub, which skips the final
                    ' label restore and MemToStd. Any other text falls through to them.
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        rito.TriangleFill = False
                        rito.RigeneraGrafica(False)
                        Exit Sub
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.TriangleFill = True
                        rito.RigeneraGrafica(False)
                        Exit Sub
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1447) '= VALORE MESSAGGI: Modalità Cursore "CursorModm"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Only the exact integers 0 to 7 pass, so 2.5 is rejected even though it lies
                    ' inside that span.
                    If ValCmdNum <> 0 And ValCmdNum <> 1 And ValCmdNum <> 2 And ValCmdNum <> 3 And ValCmdNum <> 4 And ValCmdNum <> 5 And ValCmdNum <> 6 And ValCmdNum <> 7 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2374), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.InfoCursore = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1517) '= VALORE MESSAGGI: OSnap attivo "OsnapAct"
                    ' Both recognised words leave through Exit Sub right after updating
                    ' SnapOggetto and its label, so the end-of-method restore does not run for
                    ' them.
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        rito.SnapOggetto = False
                        rito.LblOsnap.BackColor = SystemColors.GradientInactiveCaption
                        rito.LblOsnap.ForeColor = SystemColors.ControlText
                        Exit Sub
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.SnapOggetto = True
                        rito.LblOsnap.BackColor = SystemColors.ControlDarkDark
                        rito.LblOsnap.ForeColor = SystemColors.ControlLightLight
                        Exit Sub
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1445) '= VALORE MESSAGGI: Scala Grafica "Scala"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Any positive scale is accepted, with no upper bound. Blank or non-numeric
                    ' text reads as 0 and is rejected.
                    If ValCmdNum <= 0 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2375), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.ScalaPianta = ValCmdNum
                        ' CharFact is kept equal to the plan scale, so it must be updated whenever
                        ' ScalaPianta changes.
                        var_global.CharFact = rito.ScalaPianta
                        ' The scale list shows the ratio form: entering 500 displays "1:500".
                        rito.ListScale.Text = "1:" & rito.ScalaPianta.ToString.Trim
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2376) '= VALORE MESSAGGI: Fattore Zoom "ZoomFactor"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The accepted zoom factor lies in the interval above 0 and up to 10000
                    ' inclusive.
                    If ValCmdNum <= 0 Or ValCmdNum > 10000 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2377), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.FattZoom = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1441) '= VALORE MESSAGGI: Spessore Video "VideThick"
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        rito.SpessoriVideo = False
                        rito.lblSpessVideo.BackColor = SystemColors.GradientInactiveCaption
                        rito.lblSpessVideo.ForeColor = SystemColors.ControlText
                        ' Line thickness changes how entities are drawn, so both toggle outcomes
                        ' regenerate the graphics. Unlike the icon and fill branches, they do not
                        ' exit early.
                        rito.RigeneraGrafica(False)
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.SpessoriVideo = True
                        rito.lblSpessVideo.BackColor = SystemColors.ControlDarkDark
                        rito.lblSpessVideo.ForeColor = SystemColors.ControlLightLight
                        rito.RigeneraGrafica(False)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2378) '= VALORE MESSAGGI: Bordo "Border"
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        ' The border setting affects drawing, so each toggle redraws. Unrecognised
                        ' text leaves RasterBordo as it was.
                        rito.RasterBordo = False
                        rito.RigeneraGrafica(False)
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.RasterBordo = True
                        rito.RigeneraGrafica(False)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1442) '= VALORE MESSAGGI: Dimensione Simboli OSnap "OSnapSize"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The symbol size must be above 0 and at most 1000.
                    If ValCmdNum <= 0 Or ValCmdNum > 1000 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(2379), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DimSimbOsnap = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2380) '= VALORE MESSAGGI: Uso Retta Cartesiana "Cartesian"
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        ' SistCat is a module-level global rather than a member of rito, so the
                        ' change reaches any code reading it, and the view is redrawn.
                        SistCat = False
                        rito.RigeneraGrafica(False)
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        SistCat = True
                        rito.RigeneraGrafica(False)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(1518) '= VALORE MESSAGGI: Elevazione "Elevaz"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The entered elevation is divided by UniMisDist before storage. For example,
                    ' if UniMisDist were 100, an entry of 250 would be stored as 2.5. No range
                    ' check is applied, so any number, including 0 from blank input, is accepted.
                    ValCmdNum = ValCmdNum / UniMisDist
                    rito.Elevazione = ValCmdNum
                    ' The label converts the stored value back to local units with dec_coord
                    ' decimals for display, so it shows roughly what the user typed.
                    rito.LblElev.Text = MsgLoaderImp.GetMsg(236) & ValueFromMeterToLocalUnit(rito.Elevazione, dec_coord, 0)

                Case "var" & MsgLoaderImp.GetMsg(2381) '= VALORE MESSAGGI: Modo Quota "QuoteMode"
                    'Nessuna Verifica
                    If StriCmd = MsgLoaderImp.GetMsg(1622) Then 'Nessuna 
                        ' Each option word maps to a mode number from 0 to 4. Text matching none
                        ' of them leaves ModoQuota unchanged and shows no warning.
                        rito.ModoQuota = 0

                    ElseIf StriCmd = MsgLoaderImp.GetMsg(1623) Then 'Quota X
                        rito.ModoQuota = 1

                    ElseIf StriCmd = MsgLoaderImp.GetMsg(1624) Then 'Quota Y
                        rito.ModoQuota = 2

                    ElseIf StriCmd = MsgLoaderImp.GetMsg(1625) Then 'Quota XY
                        rito.ModoQuota = 3

                    ElseIf StriCmd = MsgLoaderImp.GetMsg(1626) Then 'Quota Z
                        rito.ModoQuota = 4

                    End If

                Case "var" & MsgLoaderImp.GetMsg(2382) '= VALORE MESSAGGI: Punto Polare "Polar"
                    ' Polar tracking uses the same toggle and label-colour pattern as ortho and
                    ' osnap.
                    If StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        rito.PuntPolare = True
                        rito.LblPolar.BackColor = SystemColors.ControlDarkDark
                        rito.LblPolar.ForeColor = SystemColors.ControlLightLight
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        rito.PuntPolare = False
                        rito.LblPolar.BackColor = SystemColors.GradientInactiveCaption
                        rito.LblPolar.ForeColor = SystemColors.ControlText
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2383) '= VALORE MESSAGGI: Passo Punto Polare "PolarPace"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Setting a polar step also switches polar mode on and highlights its label,
                    ' so the user does not need a separate on command.
                    rito.PassoPuntPolare = UAngToRad(ValCmdNum)
                    rito.PuntPolare = True
                    rito.LblPolar.BackColor = SystemColors.ControlDarkDark
                    rito.LblPolar.ForeColor = SystemColors.ControlLightLight

                Case "var" & MsgLoaderImp.GetMsg(1420) '= VALORE MESSAGGI: Modo Tablet
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        ' The mode is written both to the TabletMode global and to My.Settings, so
                        ' it takes effect now and persists across sessions.
                        TabletMode = False
                        My.Settings.TabletMode = False
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        TabletMode = True
                        My.Settings.TabletMode = True
                    End If
                    ' Save runs even when the text matched neither word, in which case the
                    ' settings are saved unchanged.
                    My.Settings.Save()

                Case "var" & MsgLoaderImp.GetMsg(2384) '= VALORE MESSAGGI: Ampiezza Etichette "StrWidth"
                    ' Like the other numeric cases, this reads the text with Val, so blank or
                    ' non-numeric input reads as 0 and shows the warning.
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Label widths from 2 to 60 are accepted, and a valid value triggers a redraw.
                    If ValCmdNum < 2 Or ValCmdNum > 60 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1627), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.PtDimEtic = ValCmdNum
                        rito.RigeneraGrafica(False)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2385) '= VALORE MESSAGGI: Georef Fast Modificato "QuikGeoref"
                    If StriCmd = MsgLoaderImp.GetMsg(2628) Then '= VALORE MESSAGGI: Disattiva "OffValue"
                        ' This flag exists only in My.Settings and is saved at once. Unrecognised
                        ' text still triggers a save of the unchanged settings.
                        My.Settings.GeorefFast = False
                    ElseIf StriCmd = MsgLoaderImp.GetMsg(2627) Then '= VALORE MESSAGGI: Attiva "On"
                        My.Settings.GeorefFast = True
                    End If
                    My.Settings.Save()

                Case "var" & MsgLoaderImp.GetMsg(2386) '= VALORE MESSAGGI: Passo Georeferenziazione orizzontale "PaceAllX"
                    ' Here Val is applied to the raw text with no comma replacement, so "12,5"
                    ' reads as 12. An out-of-range value warns and returns before the
                    ' end-of-method restore.
                    If Val(StriCmd) < 0 Or Val(StriCmd) > 1000 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1628), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Stored as Int16 with half-to-even rounding, so 7.5 is saved as 8. The 0 to
                    ' 1000 bound keeps it within Int16 range.
                    My.Settings.FtAll = Convert.ToInt16(Val(StriCmd))
                    My.Settings.Save()

                Case "var" & MsgLoaderImp.GetMsg(2387) '= VALORE MESSAGGI: Passo Georeferenziazione verticale "PaceAllY"
                    ' Same raw Val parsing as the horizontal step, with a bound of 0 to 100. A
                    ' rejected value returns early.
                    If Val(StriCmd) < 0 Or Val(StriCmd) > 100 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1629), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The vertical step is kept as a Single in the FtPassoX setting.
                    My.Settings.FtPassoX = Convert.ToSingle(Val(StriCmd))
                    My.Settings.Save()

                Case "var" & MsgLoaderImp.GetMsg(2388) '= VALORE MESSAGGI: Altezza comandi Toolbar virtuale "ControlHeight"
                    ' Heights from 120 to 250 are accepted. Outside that range the method warns
                    ' and returns early.
                    If Val(StriCmd) < 120 Or Val(StriCmd) > 250 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1630), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    My.Settings.RibbonHeight = Convert.ToInt16(Val(StriCmd))
                    My.Settings.Save()
                    ' The height is applied to the ribbon only after it has been saved, and it is
                    ' read back from the settings value rather than from the typed text.
                    rito.Ribbon1.Height = My.Settings.RibbonHeight

                Case "var" & MsgLoaderImp.GetMsg(2389) '= VALORE MESSAGGI: Punto di Deformazione Asse 2 "P2Defx"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Neither deformation offset is validated, so blank or non-numeric input
                    ' stores 0.
                    rito.DMOffSet1 = ValCmdNum

                Case "var" & MsgLoaderImp.GetMsg(2390) '= VALORE MESSAGGI: Punto di Deformazione Asse 3 "P3Defx"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    rito.DMOffSet2 = ValCmdNum

                Case "var" & MsgLoaderImp.GetMsg(2391) '= VALORE MESSAGGI: Dimensione Simbolo "SymbolSize"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Zero is allowed here. Only negative sizes are rejected.
                    If ValCmdNum >= 0 Then
                        rito.DMSimb = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2392) '= VALORE MESSAGGI: Font Dimensionale "DimWrittingFont"
                    ' Blank input keeps the current font. Otherwise the trimmed text is stored as
                    ' typed, without checking that such a font exists.
                    If StriCmd.Trim <> "" Then rito.DMFont = StriCmd.Trim

                Case "var" & MsgLoaderImp.GetMsg(2393) '= VALORE MESSAGGI: Soppressione Dimensioni "MeasureDelete"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Valid values are exactly the integers 0 to 3. The warning appends that list
                    ' to the localized message.
                    If ValCmdNum <> 0 And ValCmdNum <> 1 And ValCmdNum <> 2 And ValCmdNum <> 3 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1632) & " 0, 1, 2, 3", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DMSopprimi = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2394) '= VALORE MESSAGGI: Simbolo dimensionale "SymbolMeas"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The same 0 to 3 enumeration check as dimension suppression, with the same
                    ' message.
                    If ValCmdNum <> 0 And ValCmdNum <> 1 And ValCmdNum <> 2 And ValCmdNum <> 3 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1632) & " 0, 1, 2, 3", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DMTipoSimb = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2395) '= VALORE MESSAGGI: Dimensione Testo Dimensionale "WrittingDimSize"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Text height accepts 0 or more. A negative value shows the shared
                    ' invalid-value warning.
                    If ValCmdNum >= 0 Then
                        rito.DMHText = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2396) '= VALORE MESSAGGI: Precisione Dimensioni "DimAccuracy"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Precision accepts only the integers 0 to 8, and the warning lists all nine
                    ' values.
                    If ValCmdNum <> 0 And ValCmdNum <> 1 And ValCmdNum <> 2 And ValCmdNum <> 3 And ValCmdNum <> 4 And ValCmdNum <> 5 And ValCmdNum <> 6 And ValCmdNum <> 7 And ValCmdNum <> 8 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1632) & " 0, 1, 2, 3, 4, 5, 6, 7, 8", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DMPrec = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2397) '= VALORE MESSAGGI: Posizione Quota "QuotePos"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Dimension position accepts only 0, 1 or 2.
                    If ValCmdNum <> 0 And ValCmdNum <> 1 And ValCmdNum <> 2 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1632) & " 0, 1, 2", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DMPosQt = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2398) '= VALORE MESSAGGI: Prefisso Dimensionale "PrefMeas"
                    rito.DMPrefix = StriCmd.Trim
                    ' Typing the localized word from message 1617 clears the prefix, because a
                    ' blank entry cannot be given at the prompt. The suffix below follows the same
                    ' rule.
                    If rito.DMPrefix = MsgLoaderImp.GetMsg(1617) Then rito.DMPrefix = ""
                Case "var" & MsgLoaderImp.GetMsg(2399) '= VALORE MESSAGGI: Suffisso Dimensionale "SuffMeas"
                    rito.DMSuffix = StriCmd.Trim
                    If rito.DMSuffix = MsgLoaderImp.GetMsg(1617) Then rito.DMSuffix = ""

                Case "var" & MsgLoaderImp.GetMsg(2400) ' = VALORE MESSAGGI: Tipo Simbolo Quota "DMTpSimbQt"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Unlike the other dimension enumerations this one starts at 1, so 0 is
                    ' rejected.
                    If ValCmdNum <> 1 And ValCmdNum <> 2 And ValCmdNum <> 3 And ValCmdNum <> 4 Then
                        MessageBox.Show(MsgLoaderImp.GetMsg(1632) & " 1, 2, 3, 4", MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        rito.DMTpSimbQt = ValCmdNum
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2401) '= VALORE MESSAGGI: Dimensioni Simbolo Quota "DMSimbQt"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Zero is accepted. Only negative sizes warn.
                    If ValCmdNum >= 0 Then
                        rito.DMSimbQt = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2402) '= VALORE MESSAGGI: Minima Coordinata X "MinXCoord"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The bounds must stay ordered with Min below Max, so each new value is
                    ' compared against the current opposite bound. With ParamMaxX at 100, a
                    ' minimum of 100 is rejected and 99.9 is accepted.
                    If ValCmdNum < ParamMaxX Then
                        ParamMinX = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2403) '= VALORE MESSAGGI: Massima Coordinata X "MaxXCoord"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The mirror check: the new maximum must be strictly greater than the current
                    ' ParamMinX.
                    If ValCmdNum > ParamMinX Then
                        ParamMaxX = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2404) '= VALORE MESSAGGI: Minima Coordinata Y "MinYCoord"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The Y bounds follow the same ordering rule as X.
                    If ValCmdNum < ParamMaxY Then
                        ParamMinY = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2405) '= VALORE MESSAGGI: Massima Coordinata Y "MaxYCoord"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The new Y maximum must exceed the current ParamMinY, otherwise it is
                    ' refused.
                    If ValCmdNum > ParamMinY Then
                        ParamMaxY = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2406) '= VALORE MESSAGGI: Modo Visualizzazione Coordinate "CoordDispMode"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The display mode must be an integer from 0 to 5.
                    If ValCmdNum = 0 Or ValCmdNum = 1 Or ValCmdNum = 2 Or ValCmdNum = 3 Or ValCmdNum = 4 Or ValCmdNum = 5 Then
                        Parametratura = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2407) '= VALORE MESSAGGI: Passo unitario coordinate X "CoordinatePaceX"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' Step sizes must be strictly positive. Blank input reads as 0 and is refused.
                    If ValCmdNum > 0 Then
                        ParamPassoX = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2408) '= VALORE MESSAGGI: Passo unitario coordinate Y "CoordinatePaceY"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The Y step follows the same strictly-positive rule as the X step.
                    If ValCmdNum > 0 Then
                        ParamPassoY = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2409) '= VALORE MESSAGGI: Dimensione Font coord "CoordDimFont"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The font size for coordinate labels must be above 0.
                    If ValCmdNum > 0 Then
                        ParamDmFont = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                Case "var" & MsgLoaderImp.GetMsg(2410) '= VALORE MESSAGGI: Legenda Croci "LegendaCroci"
                    ValCmdNum = Val(StriCmd.Replace(",", "."))
                    ' The cross legend size must be above 0. Like the other coordinate parameters,
                    ' it is stored in a global.
                    If ValCmdNum > 0 Then
                        ParamDmCroce = ValCmdNum
                    Else
                        MessageBox.Show(MsgLoaderImp.GetMsg(1631), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

            End Select 'Fine check del valore delle costanti di sistema
            ' Restores the instruction text saved in the command state before the prompt replaced
            ' it. Warnings shown above reach this line too, but early Exit Sub paths do not.
            rito.LblIstruz.Text = .IstruzMem
            ' MemToStd is the last step on every path that reaches here, after the variable has
            ' been handled or rejected.
            rito.CmdIS.MemToStd()

        End With
    End Sub

End Module
