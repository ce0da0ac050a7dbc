' Applies one grip edit to a single entity of the active document's plan drawing, choosing the
' edit from the shared TipoGrips field after EstraiCoordinate has turned a command string into a
' target point Tras. Most branches open the undo stream with var_global.ReindirFileUndo, write a
' short header, let MemorizzaDatiUndoCAD save the entity, then change its vertices and go back to
' patch the value of i into the header before closing the stream. Copy branches instead record
' only the entity count and then shift a new copy made by CreaCopiaEntCAD. Relative moves use the
' offset from CmdExternalData.P1Click to Tras, and absolute ones write Tras directly. Every call
' whose string parses ends by clearing TipoGrips and redrawing.
Option Strict Off
Option Explicit On
Imports CubeOfficeAppCore.AppWindowIDs
Imports CubeOfficeAppCore
Imports System.IO
Imports CubeDoc

Partial Public Class rito
    Inherits RibbonForm

#Region "ModificaByGrips"
    ''' <summary>
    ''' The caller must set TipoGrips before calling. idx picks the entity in the plan list,
    ''' MemIdSub_i picks the vertex or side in several branches, and From3D decides whether relative
    ''' moves also shift Z. If EstraiCoordinate returns False nothing happens at all: no undo
    ''' record, no reset of TipoGrips and no redraw. A TipoGrips value with no matching Case changes
    ''' nothing, but TipoGrips is still reset and the view is still redrawn.
    ''' </summary>
    Friend Sub ModificaByGrips(ByVal StriCmd As String, ByVal idx As Integer, ByVal From3D As Boolean)
        ' The window is read once. Every undo header stores it as an Int16, and it also gates the
        ' copy branches: some run only in the CAD window, others in CAD or LayoutCAD.
        Dim windowActive As ActiveWindowEnum = getActiveWindow()
        ' pntCAD is the plan entity list of the active document. It supplies the entity being
        ' edited and, through GetCount, the entity count that copy branches store in their undo
        ' record.
        Dim pntCAD As CubeDoc.CubeEntDisPianta = var_global.getActiveDocument().GetEntDisPianta
        Dim StrCmd As String
        Dim Tras As Types.co3d
        Dim TipoTras As Short
        Dim OrigineTras As Integer
        Dim StrCmdExt As String
        Dim appo As Types.Disegno
        Dim i, NValSel As Integer
        ' pto and raggio receive results: the circle centre and radius from CerchioPer3Pti, or the
        ' intersection point in the side-projection branches.
        Dim pto As Types.co2d
        Dim raggio As Double
        Dim appoDis As Types.Disegno
        ' appox and appoy hold vector components and appoaz and appoaz2 hold angles, except in
        ' cases 57 and 58, where appoaz2 holds a side length.
        Dim appox, appoy As Double, appoaz, appoaz2 As Double
        StrCmd = StriCmd
        ' EstraiCoordinate fills Tras with the destination point and TipoTras with the input kind.
        ' Below this call only Tras and TipoTras are read from its outputs.
        If EstraiCoordinate(StrCmd, Tras, TipoTras, OrigineTras, StrCmdExt) = True Then
            'CALCOLO DELL'ESTREMO
            If TipoTras = 0 Then
                ' When TipoTras is 0, ControlloDirezione receives the first pick point and Tras
                ' before any branch reads Tras.
                mCAD2DWindow.ControlloDirezione(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P1Click.z, _
                                                Tras.x, Tras.y, Tras.z)
            End If

            ' appo is fetched once. Most branches edit it in place, while the copy branches only
            ' read it and write to appoDis.
            appo = pntCAD.EntDisPiantaByIndex(idx)
            Select Case TipoGrips
                Case 1 'estremo linea
                    ' The in-place undo record is laid out the same way in every such branch.
                    ' ReindirFileUndo opens the stream. An Int16 kind and the window as an Int16
                    ' form the header. Seek(4, Current) skips a 4-byte gap. MemorizzaDatiUndoCAD
                    ' saves the entity before it is touched. After the edit, Seek(4, Begin) comes
                    ' back to that gap, which sits right after the two Int16 values when each
                    ' takes two bytes, and stores the value i holds by then.
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' End grip: vertex 1 takes the whole Tras point, Z included, while vertex 2
                    ' stays put. Example: the line (0,0)-(10,0) dragged to Tras (2,3) becomes
                    ' (2,3)-(10,0).
                    appo.SetVertexCoords(1, Tras)
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    ' Each in-place branch closes the stream right after writing the slot, so one
                    ' call produces one complete record.
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 2 'estremo linea
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Same as case 1 but for vertex 2, the other end of the line.
                    appo.SetVertexCoords(2, Tras)
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 3 'centro linea
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Middle grip: both endpoints shift by Tras minus P1Click, so the line moves
                    ' without changing shape. Example: with P1Click (5,0) and Tras (7,1), the
                    ' endpoints (0,0)-(10,0) become (2,1)-(12,1). Z shifts only when From3D is
                    ' True, so a 2D drag keeps elevations.
                    appo.SetVertexX(1, appo.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(1, appo.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                    If From3D = True Then
                        appo.SetVertexZ(1, appo.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                    End If
                    appo.SetVertexX(2, appo.VertexCoords(2).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(2, appo.VertexCoords(2).y + Tras.y - CmdExternalData.P1Click.y)
                    If From3D = True Then
                        appo.SetVertexZ(2, appo.VertexCoords(2).z + Tras.z - CmdExternalData.P1Click.z)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 4 'Move-copy linea 0
                    ' This copy branch runs in the CAD and LayoutCAD windows. In any other window
                    ' nothing is written or copied, but TipoGrips is still reset below.
                    If windowActive = ActiveWindowEnum.CAD Or windowActive = ActiveWindowEnum.LayoutCAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        ' A copy undo record holds the Int16 value 4, the window, and the entity
                        ' count taken before the copy exists. No entity data is saved, because the
                        ' original is not modified.
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        ' The copy is made from the unedited original, and only appoDis is then
                        ' shifted by the drag offset, so the original line stays where it was.
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        appoDis.SetVertexX(1, appoDis.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(1, appoDis.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(1, appoDis.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                        appoDis.SetVertexX(2, appoDis.VertexCoords(2).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(2, appoDis.VertexCoords(2).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(2, appoDis.VertexCoords(2).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    End If
                ' Cases 5 and 8 share this code: only vertex 1 shifts by the drag offset, and any
                ' other vertices stay as they are.
                Case 5, 8 'punto singolo punto iniziale
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    appo.SetVertexX(1, appo.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(1, appo.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                    If From3D = True Then
                        appo.SetVertexZ(1, appo.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 6, 9 'move-copy punto singolo punto iniziale
                    ' Cases 6 and 9 copy only in the CAD window, unlike case 4, which also accepts
                    ' LayoutCAD. Only vertex 1 of the copy is moved.
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        appoDis.SetVertexX(1, appoDis.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(1, appoDis.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(1, appoDis.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    End If
                Case 7 'Raggio
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Radius grip: the new value is the planar distance from the first pick point
                    ' to Tras, stored in vertex 2's X. Example: P1Click (1,1) and Tras (4,5) give
                    ' sqrt(9+16) = 5. Z plays no part.
                    appox = CmdExternalData.P1Click.x - Tras.x
                    appoy = CmdExternalData.P1Click.y - Tras.y
                    appo.SetVertexX(2, Math.Sqrt(appox * appox + appoy * appoy))

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 10 'estremo raggio
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' The arc is rebuilt through three points in the order Tras, P2Click, P1Click.
                    ' CerchioPer3Pti fills pto with the centre and raggio with the radius.
                    fCAD.CerchioPer3Pti(Tras.x, Tras.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, pto.x, pto.y, raggio)

                    ' If the radius is zero or less, the entity keeps its old geometry, yet the
                    ' undo record is still completed and the stream closed below.
                    If raggio > 0 Then
                        appox = Tras.x - pto.x
                        appoy = Tras.y - pto.y
                        ' The start angle is the azimuth from the centre to Tras. It passes
                        ' through AzimutToDirez, as the end angle does, so both use the same
                        ' convention before they are subtracted.
                        ThpCAD.Azimut(appox, appoy, appoaz)
                        ThpCAD.AzimutToDirez(appoaz)

                        appox = CmdExternalData.P1Click.x - pto.x
                        appoy = CmdExternalData.P1Click.y - pto.y
                        ThpCAD.Azimut(appox, appoy, appoaz2)
                        ThpCAD.AzimutToDirez(appoaz2)
                        ' The sweep is the end angle minus the start angle, brought back into the
                        ' positive range by adding 2π once. Example: start 3π/2 and end π/2 give
                        ' -π, which is stored as π.
                        appoaz2 = appoaz2 - appoaz
                        If appoaz2 < 0 Then
                            appoaz2 = 2 * Math.PI + appoaz2
                        End If

                        ' Arc storage: vertex 1 holds the centre, with Tras's Z as the elevation.
                        ' Vertex 2 holds the radius in X, the start angle in Y and the sweep in Z.
                        appo.SetVertexX(1, pto.x)
                        appo.SetVertexY(1, pto.y)
                        appo.SetVertexZ(1, Tras.z)

                        appo.SetVertexX(2, raggio)
                        appo.SetVertexY(2, appoaz)

                        appo.SetVertexZ(2, appoaz2)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 11 'estremo 2 arco
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Same rebuild, but the points go in as P1Click, P2Click, Tras. The start
                    ' angle is taken at P1Click and the end angle at Tras, which is the dragged
                    ' end.
                    fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, Tras.x, Tras.y, pto.x, pto.y, raggio)
                    If raggio > 0 Then
                        appox = CmdExternalData.P1Click.x - pto.x
                        appoy = CmdExternalData.P1Click.y - pto.y
                        ThpCAD.Azimut(appox, appoy, appoaz)
                        ThpCAD.AzimutToDirez(appoaz)

                        appox = Tras.x - pto.x
                        appoy = Tras.y - pto.y
                        ThpCAD.Azimut(appox, appoy, appoaz2)
                        ThpCAD.AzimutToDirez(appoaz2)
                        appoaz2 = appoaz2 - appoaz
                        If appoaz2 < 0 Then
                            appoaz2 = 2 * Math.PI + appoaz2
                        End If

                        appo.SetVertexX(1, pto.x)
                        appo.SetVertexY(1, pto.y)
                        appo.SetVertexZ(1, Tras.z)

                        appo.SetVertexX(2, raggio)
                        appo.SetVertexY(2, appoaz)

                        appo.SetVertexZ(2, appoaz2)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 12 'estremo 3 arco
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Here Tras is the middle of the three points. The start stays at P1Click and
                    ' the end at P2Click, and the dragged grip only changes the curvature through
                    ' the centre and radius.
                    fCAD.CerchioPer3Pti(CmdExternalData.P1Click.x, CmdExternalData.P1Click.y, Tras.x, Tras.y, CmdExternalData.P2Click.x, CmdExternalData.P2Click.y, pto.x, pto.y, raggio)
                    If raggio > 0 Then
                        appox = CmdExternalData.P1Click.x - pto.x
                        appoy = CmdExternalData.P1Click.y - pto.y
                        ThpCAD.Azimut(appox, appoy, appoaz)
                        ThpCAD.AzimutToDirez(appoaz)

                        appox = CmdExternalData.P2Click.x - pto.x
                        appoy = CmdExternalData.P2Click.y - pto.y
                        ThpCAD.Azimut(appox, appoy, appoaz2)
                        ThpCAD.AzimutToDirez(appoaz2)

                        appoaz2 = appoaz2 - appoaz
                        If appoaz2 < 0 Then
                            appoaz2 = 2 * Math.PI + appoaz2
                        End If

                        appo.SetVertexX(1, pto.x)
                        appo.SetVertexY(1, pto.y)
                        appo.SetVertexZ(1, Tras.z)

                        appo.SetVertexX(2, raggio)
                        appo.SetVertexY(2, appoaz)

                        appo.SetVertexZ(2, appoaz2)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 13 'estremo poly line
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' A closed polygon repeats its first vertex as its last, so editing either end
                    ' writes both to keep it closed. An open polyline changes only vertex
                    ' MemIdSub_i. Example: with 5 stored vertices, dragging vertex 1 also sets
                    ' vertex 5 to Tras.
                    If appo.Flags = Types.Disegno.TypePoly.POLYGON Then
                        If MemIdSub_i = 1 Then
                            appo.SetVertexCoords(MemIdSub_i, Tras)
                            appo.SetVertexCoords(appo.GetVertexCount, Tras)
                        ElseIf MemIdSub_i = appo.GetVertexCount Then
                            appo.SetVertexCoords(MemIdSub_i, Tras)
                            appo.SetVertexCoords(1, Tras)
                        Else
                            appo.SetVertexCoords(MemIdSub_i, Tras)
                        End If
                    Else
                        appo.SetVertexCoords(MemIdSub_i, Tras)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 14 'centro poly line
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Whole-polyline move: every vertex from 1 to Num shifts by the drag offset.
                    ' The parameter idx is reused as the loop counter, which does not matter here
                    ' because appo was already fetched with it.
                    NValSel = appo.Num
                    For idx = 1 To NValSel
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 15 'move-copy polyline
                    If windowActive = ActiveWindowEnum.CAD Or windowActive = ActiveWindowEnum.LayoutCAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        ' The loop bound comes from the copy's Num, but positions are read from
                        ' the original appo. Each copied vertex therefore becomes the original
                        ' vertex plus the offset.
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        NValSel = appoDis.Num
                        For idx = 1 To NValSel
                            appoDis.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                            appoDis.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                            If From3D = True Then
                                appoDis.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                            End If
                        Next
                    End If
                ' Single-point move.
                Case 16 'punto singolo
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Only X and Y of vertex 1 shift. Unlike cases 5 and 8, Z is never changed,
                    ' even when From3D is True.
                    appo.SetVertexX(1, appo.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(1, appo.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                ' Copies a lone point and shifts it in XY only, in the CAD window only.
                Case 17 'move-copy punto solo
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        appoDis.SetVertexX(1, appoDis.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(1, appoDis.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                    End If
                Case 31 'ingrandimento cerchio
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Takes the azimuth from the centre in vertex 1 to Tras and stores it in
                    ' vertex 2's Y. Vertex 2's X, where case 7 writes the radius, is left alone.
                    appox = Tras.x - appo.VertexCoords(1).x
                    appoy = Tras.y - appo.VertexCoords(1).y
                    ThpCAD.Azimut(appox, appoy, appoaz)
                    ThpCAD.AzimutToDirez(appoaz)
                    appo.SetVertexY(2, appoaz)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 18 'testo con base 0
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Vertex MemIdSub_i takes Tras's X and Y, and its Z keeps the old value.
                    appo.SetVertexX(MemIdSub_i, Tras.x)
                    appo.SetVertexY(MemIdSub_i, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    ' The hatch is regenerated from the edited boundary after the undo record is
                    ' closed. The CType requires appo to be a HatchEntity; any other entity type
                    ' raises InvalidCastException at this point.
                    GeneraCampitura(CType(appo, Types.HatchEntity))
                Case 19 'spostamento sestina
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' All vertices from 1 to Num shift by the drag offset. The hatch is then
                    ' regenerated so the fill follows the moved boundary.
                    NValSel = appo.Num
                    For idx = 1 To NValSel
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    GeneraCampitura(CType(appo, Types.HatchEntity))
                Case 20 'move-copy sestina
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        ' This copy loop is bounded by the copy's GetVertexCount, where cases 15,
                        ' 41 and 47 use Num. Vertices are read from the original and written to
                        ' the copy.
                        NValSel = appoDis.GetVertexCount
                        For idx = 1 To NValSel
                            appoDis.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                            appoDis.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                            If From3D = True Then
                                appoDis.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                            End If
                        Next
                    End If
                Case 21 'punto corrente singolo punto
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Absolute placement: vertex 1 takes Tras's X and Y directly rather than an
                    ' offset, so the point lands exactly on the parsed coordinate.
                    appo.SetVertexX(1, Tras.x)
                    appo.SetVertexY(1, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 22 'move-copy punto corrente singolo punto
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        ' Copies the point in the CAD window only and shifts vertex 1 by the
                        ' offset, with Z following when From3D is True.
                        appoDis.SetVertexX(1, appoDis.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(1, appoDis.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(1, appoDis.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    End If
                Case 23 'grips del punto libero
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    ' Cases 23 to 27 write 26 as the first header value instead of 5. The rest of
                    ' the record follows the usual layout.
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(26))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    appo.SetVertexX(1, Tras.x)
                    appo.SetVertexY(1, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    ' After vertex 1 moves to Tras, CostruisciQuotatura rebuilds the dimension
                    ' from the changed entity. Cases 23 and 24 run identical code.
                    CostruisciQuotatura(appo)
                Case 24 'grips del punto libero
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(26))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    appo.SetVertexX(1, Tras.x)
                    appo.SetVertexY(1, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    CostruisciQuotatura(appo)
                Case 25 'grips testo quotatura
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(26))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Grip on vertex 7, set absolutely from Tras's X and Y, then followed by the
                    ' same rebuild.
                    appo.SetVertexX(7, Tras.x)
                    appo.SetVertexY(7, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    CostruisciQuotatura(appo)
                Case 26 'grips testo geometrie rito
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(26))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Vertex 8 here, and vertex 9 in case 27. Case 27 does not call
                    ' CostruisciQuotatura afterwards, unlike cases 23 to 26.
                    appo.SetVertexX(8, Tras.x)
                    appo.SetVertexY(8, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                    CostruisciQuotatura(appo)
                Case 27 'grips testo geometrie rito2
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(26))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    appo.SetVertexX(9, Tras.x)
                    appo.SetVertexY(9, Tras.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 28 'face3d
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Vertex MemIdSub_i of the face takes the whole Tras point, Z included. The
                    ' face is then passed to Faccia3DInSensoOrario before the header slot is
                    ' written.
                    appo.SetVertexCoords(MemIdSub_i, Tras)
                    Cmd_3dface.Faccia3DInSensoOrario(appo)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 29 'facce3d
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' The loop bound is fixed at 3, so only vertices 1 to 3 move, whatever else
                    ' the entity stores.
                    For idx = 1 To 3
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                ' Copies in the CAD or LayoutCAD window. Like case 20, it takes the count from the
                ' copy's GetVertexCount and reads positions from the original.
                Case 30 'copia polyline impronta rilievo
                    If windowActive = ActiveWindowEnum.CAD Or windowActive = ActiveWindowEnum.LayoutCAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        NValSel = appoDis.GetVertexCount
                        For idx = 1 To NValSel
                            appoDis.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                            appoDis.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                            If From3D = True Then
                                appoDis.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                            End If
                        Next
                    End If
                Case 32 'vertice punto di una polyline
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Same closed-polygon rule as case 13, but the last index comes from Num
                    ' rather than GetVertexCount. Only X and Y are written, so every vertex keeps
                    ' its Z.
                    If appo.Flags = Types.Disegno.TypePoly.POLYGON Then
                        If MemIdSub_i = 1 Then
                            appo.SetVertexX(MemIdSub_i, Tras.x)
                            appo.SetVertexY(MemIdSub_i, Tras.y)
                            appo.SetVertexX(appo.Num, Tras.x)
                            appo.SetVertexY(appo.Num, Tras.y)
                        ElseIf MemIdSub_i = appo.Num Then
                            appo.SetVertexX(MemIdSub_i, Tras.x)
                            appo.SetVertexY(MemIdSub_i, Tras.y)
                            appo.SetVertexX(1, Tras.x)
                            appo.SetVertexY(1, Tras.y)
                        Else
                            appo.SetVertexX(MemIdSub_i, Tras.x)
                            appo.SetVertexY(MemIdSub_i, Tras.y)
                        End If

                    Else
                        appo.SetVertexX(MemIdSub_i, Tras.x)
                        appo.SetVertexY(MemIdSub_i, Tras.y)
                    End If
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 33 'spostamento retta selezionata multipla
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Shifts all Num vertices by the drag offset, exactly as cases 14 and 40 do.
                    NValSel = appo.Num
                    For idx = 1 To NValSel
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 34 'punto quotatura origine
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0

                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)
                    ' Dimension start point: vertex 1 takes the whole Tras point. Case 35 does the
                    ' same for vertex 2.
                    appo.SetVertexCoords(1, Tras)
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 35 'punto quotatura end
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0

                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)
                    appo.SetVertexCoords(2, Tras)
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 36 'muove linea con grip centrale punto di coord.
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Same two-vertex shift as case 3: both ends move by Tras minus P1Click.
                    appo.SetVertexX(1, appo.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(1, appo.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                    If From3D = True Then
                        appo.SetVertexZ(1, appo.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                    End If
                    appo.SetVertexX(2, appo.VertexCoords(2).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(2, appo.VertexCoords(2).y + Tras.y - CmdExternalData.P1Click.y)
                    If From3D = True Then
                        appo.SetVertexZ(2, appo.VertexCoords(2).z + Tras.z - CmdExternalData.P1Click.z)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 37 'move-copy linea deformazione
                    ' Copies and shifts a two-vertex entity, in the CAD window only.
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        appoDis.SetVertexX(1, appoDis.VertexCoords(1).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(1, appoDis.VertexCoords(1).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(1, appoDis.VertexCoords(1).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                        appoDis.SetVertexX(2, appoDis.VertexCoords(2).x + Tras.x - CmdExternalData.P1Click.x)
                        appoDis.SetVertexY(2, appoDis.VertexCoords(2).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appoDis.SetVertexZ(2, appoDis.VertexCoords(2).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    End If
                Case 38 'Rotazione rettangolo
                    ' The direction of the side from vertex 1 to vertex 2 is read before the undo
                    ' save, from the unedited entity. It decides the sign of the move applied to
                    ' vertex 0.
                    appox = appo.VertexCoords(2).x - appo.VertexCoords(1).x
                    appoy = appo.VertexCoords(2).y - appo.VertexCoords(1).y
                    ThpCAD.Azimut(appox, appoy, appoaz)
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' When the azimuth lies in [0, π), vertex 0 moves by the offset; otherwise it
                    ' moves by minus the offset. Example: an offset of (2,1) with azimuth 0.5 adds
                    ' (2,1), and with azimuth 4 subtracts it. Unlike the arc branches, this
                    ' azimuth does not pass through AzimutToDirez.
                    If appoaz >= 0 And appoaz < Math.PI Then
                        appo.SetVertexX(0, appo.VertexCoords(0).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(0, appo.VertexCoords(0).y + Tras.y - CmdExternalData.P1Click.y)
                    Else
                        appo.SetVertexX(0, appo.VertexCoords(0).x - Tras.x + CmdExternalData.P1Click.x)
                        appo.SetVertexY(0, appo.VertexCoords(0).y - Tras.y + CmdExternalData.P1Click.y)
                    End If
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 39 'spostamento testo geometrie rito
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Vertex MemIdSub_i is placed at the whole Tras point.
                    appo.SetVertexCoords(MemIdSub_i, Tras)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 40 'jerpoint muovi
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Every vertex from 1 to Num shifts by the drag offset, with Z following only
                    ' when From3D is True.
                    NValSel = appo.Num
                    For idx = 1 To NValSel
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 41 'jercopypoly
                    If windowActive = ActiveWindowEnum.CAD Or windowActive = ActiveWindowEnum.LayoutCAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        ' Copies in the CAD or LayoutCAD window. The loop is bounded by the copy's
                        ' Num and reads positions from the original.
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        NValSel = appoDis.Num
                        For idx = 1 To NValSel
                            appoDis.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                            appoDis.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                            If From3D = True Then
                                appoDis.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                            End If
                        Next
                    End If
                Case 42 'jer rotazione rettangolo su vertice
                    ' Same sign rule as case 38, but the direction comes from the last side,
                    ' vertex Num-1 to vertex Num, so the entity needs at least two vertices.
                    appox = appo.VertexCoords(appo.Num).x - appo.VertexCoords(appo.Num - 1).x
                    appoy = appo.VertexCoords(appo.Num).y - appo.VertexCoords(appo.Num - 1).y
                    ThpCAD.Azimut(appox, appoy, appoaz2)
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    If appoaz2 >= 0 And appoaz2 < Math.PI Then
                        appo.SetVertexX(0, appo.VertexCoords(0).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(0, appo.VertexCoords(0).y + Tras.y - CmdExternalData.P1Click.y)
                    Else
                        appo.SetVertexX(0, appo.VertexCoords(0).x - Tras.x + CmdExternalData.P1Click.x)
                        appo.SetVertexY(0, appo.VertexCoords(0).y - Tras.y + CmdExternalData.P1Click.y)
                    End If
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 43 'jer deformazione rettangolo
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' The loop is fixed over vertices 1 to 7 and moves XY only. Vertex 0 and any
                    ' vertex above 7 keep their place.
                    For idx = 1 To 7
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                    Next

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 44 'jer vertice corrente
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Only vertex 7 shifts by the drag offset, in XY.
                    appo.SetVertexX(7, appo.VertexCoords(7).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(7, appo.VertexCoords(7).y + Tras.y - CmdExternalData.P1Click.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 45 'jer cambio punto vertice
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    NValSel = pntCAD.GetCount + 1
                    ' The copy is taken before the edit, so it keeps the old position of vertex
                    ' MemIdSub_i while the original receives Tras.
                    appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)


                    appo.SetVertexCoords(MemIdSub_i, Tras)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 46 'copy polyline cambio punto vertice
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    NValSel = pntCAD.GetCount + 1
                    ' The copy is created first and the original is then moved by the offset, so
                    ' the copy is what remains at the old place.
                    appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)

                    NValSel = appo.Num
                    For idx = 1 To NValSel
                        appo.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                        appo.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                        If From3D = True Then
                            appo.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                        End If
                    Next
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 47 'move-copy pointpoly
                    If windowActive = ActiveWindowEnum.CAD Then
                        NValSel = pntCAD.GetCount
                        CubeOfficeAppCore.var_global.ReindirFileUndo()
                        CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(4))
                        CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                        CubeOfficeAppCore.var_global.MemUndo.Write(NValSel) 'memorizzo se c'era gia un oggetto selezionato
                        CubeOfficeAppCore.var_global.MemUndo.Close()
                        NValSel = NValSel + 1
                        ' Copies in the CAD window only, then shifts each of the copy's Num
                        ' vertices from the original's positions.
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                        NValSel = appoDis.Num
                        For idx = 1 To NValSel
                            appoDis.SetVertexX(idx, appo.VertexCoords(idx).x + Tras.x - CmdExternalData.P1Click.x)
                            appoDis.SetVertexY(idx, appo.VertexCoords(idx).y + Tras.y - CmdExternalData.P1Click.y)
                            If From3D = True Then
                                appoDis.SetVertexZ(idx, appo.VertexCoords(idx).z + Tras.z - CmdExternalData.P1Click.z)
                            End If
                        Next
                    End If
                Case 48 'testo geometrie rito 4 punto angolo
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Only vertex 0 shifts, in XY, with no sign rule.
                    appo.SetVertexX(0, appo.VertexCoords(0).x + Tras.x - CmdExternalData.P1Click.x)
                    appo.SetVertexY(0, appo.VertexCoords(0).y + Tras.y - CmdExternalData.P1Click.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 49, 51, 53 'terrapit vertice corrente
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Case 53 also leaves a copy of the entity as it was before the edit; cases 49
                    ' and 51 only edit.
                    If TipoGrips = 53 Then
                        NValSel = pntCAD.GetCount + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                    End If

                    ' Direction of the first side, from vertex 1 to vertex 2.
                    appox = appo.VertexCoords(2).x - appo.VertexCoords(1).x
                    appoy = appo.VertexCoords(2).y - appo.VertexCoords(1).y
                    ThpCAD.Azimut(appox, appoy, appoaz)

                    ' A helper point 100 units from Tras along appoaz + 3π/2 defines a second line
                    ' through Tras. With Sin giving X and Cos giving Y, the convention case 57
                    ' relies on, that line is perpendicular to the side. The 100 only needs to be
                    ' non-zero, because the intersection does not depend on it.
                    appox = Tras.x + 100 * Math.Sin(appoaz + (3 * Math.PI) / 2)
                    appoy = Tras.y + 100 * Math.Cos(appoaz + (3 * Math.PI) / 2)
                    ' Intersecting the side's line with that line projects Tras onto the side, so
                    ' vertex 1 slides along its own side and the side keeps its direction.
                    ' Example: a side from (0,0) to (10,0) with Tras at (4,3) moves vertex 1 to
                    ' (4,0).
                    ThpCAD.intersection(appo.VertexCoords(1).x, appo.VertexCoords(1).y, appo.VertexCoords(2).x, appo.VertexCoords(2).y, Tras.x, Tras.y, appox, appoy, pto.x, pto.y)
                    appo.SetVertexX(1, pto.x)
                    appo.SetVertexY(1, pto.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 50, 52, 54 'terrapit vertice corrente
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Case 54 also keeps a copy. The last vertex is then projected onto the line
                    ' of the last side, mirroring cases 49, 51 and 53 at the other end.
                    If TipoGrips = 54 Then
                        NValSel = pntCAD.GetCount + 1
                        appoDis = CreaCopiaEntCAD(appo, appo.EntityType, True)
                    End If

                    ' Reads vertices Num-1 and Num, so at least two vertices are required.
                    appox = appo.VertexCoords(appo.Num).x - appo.VertexCoords(appo.Num - 1).x
                    appoy = appo.VertexCoords(appo.Num).y - appo.VertexCoords(appo.Num - 1).y
                    ThpCAD.Azimut(appox, appoy, appoaz)

                    appox = Tras.x + 100 * Math.Sin(appoaz + (3 * Math.PI) / 2)
                    appoy = Tras.y + 100 * Math.Cos(appoaz + (3 * Math.PI) / 2)
                    ThpCAD.intersection(appo.VertexCoords(appo.Num - 1).x, appo.VertexCoords(appo.Num - 1).y, appo.VertexCoords(appo.Num).x, appo.VertexCoords(appo.Num).y, Tras.x, Tras.y, appox, appoy, pto.x, pto.y)
                    appo.SetVertexX(appo.Num, pto.x)
                    appo.SetVertexY(appo.Num, pto.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 55 'terrapit lato iniziale
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Same projection of Tras onto the first side as case 49, writing vertex 1,
                    ' with no copy.
                    appox = appo.VertexCoords(2).x - appo.VertexCoords(1).x
                    appoy = appo.VertexCoords(2).y - appo.VertexCoords(1).y
                    ThpCAD.Azimut(appox, appoy, appoaz)

                    appox = Tras.x + 100 * Math.Sin(appoaz + (3 * Math.PI) / 2)
                    appoy = Tras.y + 100 * Math.Cos(appoaz + (3 * Math.PI) / 2)
                    ThpCAD.intersection(appo.VertexCoords(1).x, appo.VertexCoords(1).y, appo.VertexCoords(2).x, appo.VertexCoords(2).y, Tras.x, Tras.y, appox, appoy, pto.x, pto.y)
                    appo.SetVertexX(1, pto.x)
                    appo.SetVertexY(1, pto.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 56 'terrapit lato iniziale
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' Reversing the direction (vertex 2 to vertex 1) adds π to the azimuth. That
                    ' flips the helper point to the other side of Tras but leaves the
                    ' perpendicular line the same, and here the projection is written to vertex 2.
                    appox = appo.VertexCoords(1).x - appo.VertexCoords(2).x
                    appoy = appo.VertexCoords(1).y - appo.VertexCoords(2).y
                    ThpCAD.Azimut(appox, appoy, appoaz)

                    appox = Tras.x + 100 * Math.Sin(appoaz + (3 * Math.PI) / 2)
                    appoy = Tras.y + 100 * Math.Cos(appoaz + (3 * Math.PI) / 2)
                    ThpCAD.intersection(appo.VertexCoords(1).x, appo.VertexCoords(1).y, appo.VertexCoords(2).x, appo.VertexCoords(2).y, Tras.x, Tras.y, appox, appoy, pto.x, pto.y)
                    appo.SetVertexX(2, pto.x)
                    appo.SetVertexY(2, pto.y)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 57 'terrapit grip midpoint
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    ' For the side from vertex MemIdSub_i to MemIdSub_i+1, appoaz takes its
                    ' direction and appoaz2 is reused to hold its length, not an angle.
                    appox = appo.VertexCoords(MemIdSub_i + 1).x - appo.VertexCoords(MemIdSub_i).x
                    appoy = appo.VertexCoords(MemIdSub_i + 1).y - appo.VertexCoords(MemIdSub_i).y
                    ThpCAD.Azimut(appox, appoy, appoaz)
                    appoaz2 = Math.Sqrt(appox * appox + appoy * appoy)

                    ' The side is rebuilt centred on Tras with the same length and direction: each
                    ' end lies half a length away, and both ends take Tras's Z. Example: a side 6
                    ' units long gets one end 3 units before Tras and the other 3 units after.
                    If appo.Flags = Types.Disegno.TypePoly.POLYGON Then
                        appo.SetVertexX(MemIdSub_i, Tras.x - (appoaz2 / 2) * Math.Sin(appoaz))
                        appo.SetVertexY(MemIdSub_i, Tras.y - (appoaz2 / 2) * Math.Cos(appoaz))
                        appo.SetVertexZ(MemIdSub_i, Tras.z)
                        appo.SetVertexX(MemIdSub_i + 1, Tras.x + (appoaz2 / 2) * Math.Sin(appoaz))
                        appo.SetVertexY(MemIdSub_i + 1, Tras.y + (appoaz2 / 2) * Math.Cos(appoaz))
                        appo.SetVertexZ(MemIdSub_i + 1, Tras.z)
                        ' On a closed polygon the duplicated closing vertex must follow the edit.
                        ' Moving side 1 copies vertex 1 into vertex Num, and moving the last side,
                        ' which starts at Num-1, copies vertex Num into vertex 1.
                        If MemIdSub_i = 1 Then
                            appo.VertexCoords(appo.Num) = appo.VertexCoords(1)
                        ElseIf MemIdSub_i = (appo.Num - 1) Then
                            appo.VertexCoords(1) = appo.VertexCoords(appo.Num)
                        End If
                    Else
                        appo.SetVertexX(MemIdSub_i, Tras.x - (appoaz2 / 2) * Math.Sin(appoaz))
                        appo.SetVertexY(MemIdSub_i, Tras.y - (appoaz2 / 2) * Math.Cos(appoaz))
                        appo.SetVertexZ(MemIdSub_i, Tras.z)
                        appo.SetVertexX(MemIdSub_i + 1, Tras.x + (appoaz2 / 2) * Math.Sin(appoaz))
                        appo.SetVertexY(MemIdSub_i + 1, Tras.y + (appoaz2 / 2) * Math.Cos(appoaz))
                        appo.SetVertexZ(MemIdSub_i + 1, Tras.z)
                    End If

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
                Case 58 'terrapit move-copy not reset point
                    CubeOfficeAppCore.var_global.ReindirFileUndo()
                    CubeOfficeAppCore.var_global.MemUndo.Write(Convert.ToInt16(5))
                    CubeOfficeAppCore.var_global.MemUndo.Write(CType(windowActive, Int16))
                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, appo, MemIdSel)

                    appox = appo.VertexCoords(MemIdSub_i + 1).x - appo.VertexCoords(MemIdSub_i).x
                    appoy = appo.VertexCoords(MemIdSub_i + 1).y - appo.VertexCoords(MemIdSub_i).y
                    ThpCAD.Azimut(appox, appoy, appoaz)
                    appoaz2 = Math.Sqrt(appox * appox + appoy * appoy)

                    ' Same centred rebuild as case 57, but with no closed-polygon handling, so the
                    ' closing vertex of a polygon is not updated here.
                    appo.SetVertexX(MemIdSub_i, Tras.x - (appoaz2 / 2) * Math.Sin(appoaz))
                    appo.SetVertexY(MemIdSub_i, Tras.y - (appoaz2 / 2) * Math.Cos(appoaz))
                    appo.SetVertexZ(MemIdSub_i, Tras.z)
                    appo.SetVertexX(MemIdSub_i + 1, Tras.x + (appoaz2 / 2) * Math.Sin(appoaz))
                    appo.SetVertexY(MemIdSub_i + 1, Tras.y + (appoaz2 / 2) * Math.Cos(appoaz))
                    appo.SetVertexZ(MemIdSub_i + 1, Tras.z)

                    CubeOfficeAppCore.var_global.MemUndo.Seek(4, SeekOrigin.Begin)
                    CubeOfficeAppCore.var_global.MemUndo.Write(i)
                    CubeOfficeAppCore.var_global.MemUndo.Close()
            End Select
            ' Clearing TipoGrips leaves the next call with no grip kind until the caller sets one
            ' again.
            TipoGrips = 0
            ' Redraws after every branch, whether or not the entity actually changed.
            RigeneraGrafica(False)
        End If
    End Sub
#End Region
End Class
