Imports CubeOfficeAppCore.var_global
Imports CubeDoc.CubeDocument
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore.ThpCAD
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports CubeCustomComponents
Imports AppShared
Imports CubeOfficeAppCore


Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef
#Region " funzione di formattazione del testo per la Lista entita' "
    ''' <summary>
    ''' Builds in StriList the summary text for one item. Tipo selects the collection: 1 survey
    ''' point, 2 plan drawing entity, 3 boundary, 4 raster image. Indice is the item's index in that
    ''' collection. Any other Tipo yields an empty string. For Tipo 2, an entity type with no
    ''' matching case leaves StriList as the caller passed it.
    ''' </summary>
    Private Sub StringaListEntPianta(ByRef StriList As String, ByVal Tipo As Short, ByVal Indice As Integer)
        'dichiarazione variabili locali
        Dim dxAppo As Double
        ' dyAppo changes meaning from case to case. It is the y component for distances and
        ' vectors, the circumference for circles, the length written by AreaPoligono for polygons,
        ' 3D faces and boundaries, and the second area for 3D triangles. Read it only in the case
        ' that set it.
        Dim dyAppo As Double
        ' dzAppo is the end z minus the start z for distances and vectors. It is shown under
        ' message 623 and is also the numerator of the slope.
        Dim dzAppo As Double
        ' ThpCAD.Azimut fills dyxsegnoAppo by reference, so that call must come after dxAppo and
        ' dyAppo are set for the same entity.
        Dim dyxsegnoAppo As Double
        ' Horizontal length is kept as Single, so it is rounded to single precision before
        ' display, the zero test and the slope division.
        Dim fLunghAppo As Single

        'Accesso agli oggetti di interesse
        Dim doc As CubeDocument = getActiveDocument()
        ' Each case turns the item's stored layer index into a Layer through this collection, and
        ' shows that layer's Nome after message 605.
        Dim Layers As CubeLayers = doc.GetLayers
        ' Every collection is fetched on each call whatever Tipo is, although each case reads only
        ' one of them besides Layers.
        Dim PuntiTopo1 As CubePuntiTopo = doc.GetPuntiTopo
        Dim Contorni1 As CubeContorni = doc.GetContorni
        Dim EntRast1 As CubeEntRaster = doc.GetEntRaster
        Dim EntDisPianta1 As CubeEntDisPianta = doc.GetEntDisPianta
        ' Fieldbook1 is read only in the boundary case, and only when that boundary has a positive
        ' idLibretto.
        Dim Fieldbook1 As CubeFieldbook = doc.GetFieldbook

        '------------------------------------------
        'STRINGA DI RIEPILOGO RELATIVA AL CONTORNO
        '------------------------------------------
        Select Case Tipo
            ' Survey point: every coordinate goes through ValueFromMeterToLocalUnit with
            ' dec_coord, the same converter and setting used for coordinates throughout this
            ' method.
            Case 1
                '-----------------------------------
                '  punto topografico
                '-----------------------------------
                Dim pntToRet As CubePuntoTopo = PuntiTopo1.PointByIndex(Indice)
                ' The point's Layer field is an index into Layers, not a name.
                Dim layToRet As Layer = Layers.LayerByIndex(pntToRet.Layer)
                ' Unlike drawing entities, the point text starts with message 476 between dashes
                ' and never gets a block line. The description and the code are its last two
                ' lines.
                StriList = "- " & MsgLoaderImp.GetMsg(476) & " -" & vbCrLf & MsgLoaderImp.GetMsg(604) & " " & pntToRet.Nome & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1967) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(pntToRet.Pos.x, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1968) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(pntToRet.Pos.y, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1969) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(pntToRet.Pos.z, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(606) & " " & pntToRet.Descrizione & _
                            vbCrLf & MsgLoaderImp.GetMsg(607) & " " & pntToRet.Code
            ' Plan drawing entity: the entity's own Tipo, not the outer Tipo argument, chooses the
            ' layout below.
            Case 2
                '-----------------------------------
                '  entita' disegno in pianta
                '-----------------------------------
                Dim entToRet As CubeDoc.Types.Disegno = EntDisPianta1.EntDisPiantaByIndex(Indice)
                ' The layer is looked up before the entity type is checked, so the lookup also
                ' runs for types that have no case and leave StriList untouched.
                Dim layToRet As Layer = Layers.LayerByIndex(entToRet.Layer)
                ' The handled type codes are 1 and 3 to 15, so a type 2 entity falls through. Each
                ' case starts with message 619, a type message, a blank line and the layer line,
                ' and ends by appending the block line when NumBlocco is positive.
                Select Case entToRet.Tipo
                    '-----------------------------------
                    '  distanza 
                    '-----------------------------------
                    Case 1
                        ' Components run from vertex 1 to vertex 2; vertices are numbered from 1.
                        dxAppo = entToRet.get_VertexCoords(2).x - entToRet.get_VertexCoords(1).x : dyAppo = entToRet.get_VertexCoords(2).y - entToRet.get_VertexCoords(1).y : dzAppo = entToRet.get_VertexCoords(2).z - entToRet.get_VertexCoords(1).z
                        ' Fills dyxsegnoAppo with the direction of dx, dy. It is shown later
                        ' through RadToUAng, so it is taken as radians.
                        ThpCAD.Azimut(dxAppo, dyAppo, dyxsegnoAppo)
                        ' Horizontal length only; dz is left out here and shown separately as the
                        ' height difference. For example, dx=3, dy=4, dz=2 gives length 5 and
                        ' slope 2/5*100 = 40%.
                        fLunghAppo = Math.Sqrt(dxAppo * dxAppo + dyAppo * dyAppo)
                        ' A zero horizontal length means the two ends are vertically aligned.
                        ' Slope would divide by zero, so the other branch shows message 624 in its
                        ' place.
                        If fLunghAppo <> 0 Then


                            ' Coordinates use dec_coord, while length, height difference and slope
                            ' use dec_mis. The azimuth is converted by RadToUAng, formatted with
                            ' dec_ang and followed by the unit text from TxtUAng.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(620) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & _
                            MsgLoaderImp.GetMsg(1967) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1968) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1969) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1967) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1968) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1969) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).z, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(621) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(fLunghAppo, dec_mis) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1386) & " " & NumFormat.MyOutFormat(RadToUAng(dyxsegnoAppo), dec_ang) & " " & TxtUAng() & vbCrLf & _
                            MsgLoaderImp.GetMsg(623) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dzAppo, dec_mis) & vbCrLf & _
                            MsgLoaderImp.GetMsg(622) & " " & NumFormat.MyOutFormat(dzAppo / fLunghAppo * 100, dec_mis) & "%"
                        Else
                            ' This has the same lines as the branch above down to the height
                            ' difference, then message 624 where the slope would go. The length
                            ' shown here is 0.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(620) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & _
                            MsgLoaderImp.GetMsg(1967) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1968) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1969) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1967) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1968) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1969) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).z, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(621) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(fLunghAppo, dec_mis) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1386) & " " & NumFormat.MyOutFormat(RadToUAng(dyxsegnoAppo), dec_ang) & " " & TxtUAng() & vbCrLf & _
                            MsgLoaderImp.GetMsg(623) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dzAppo, dec_mis) & vbCrLf & _
                            MsgLoaderImp.GetMsg(624)
                        End If
                        ' Block number is appended only when positive; zero or negative means no
                        ' block line.
                        If entToRet.NumBlocco > 0 Then
                            ' The block number is trimmed after ToString, so no padding follows
                            ' message 625.
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If

                    '-----------------------------------
                    '  cerchio 
                    '-----------------------------------
                    Case 3

                        ' Radius is stored in x of vertex 2, and area is π r². For example, r=10
                        ' gives 314.16.
                        dxAppo = entToRet.get_VertexCoords(2).x * entToRet.get_VertexCoords(2).x * Math.PI
                        ' Circumference is 2π r; r=10 gives 62.83.
                        dyAppo = entToRet.get_VertexCoords(2).x * 2 * Math.PI
                        ' Circle lines: the centre under labels 1970 to 1972, the radius under
                        ' 627, the circumference under 628 and the area under 1973. The area goes
                        ' through AreaFromMeterToLocalUnit, not the linear converter used for the
                        ' other values.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(626) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1970) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1971) & ": " & _
                                ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1972) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(627) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(628) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dyAppo, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(1973) & " " & _
                                ModUniMeasure.AreaFromMeterToLocalUnit(dxAppo, dec_mis)
                        ' The block line comes after the area, so when present it is the last line
                        ' of the circle text.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  sfera 
                    '-----------------------------------
                    Case 4
                        ' Radius and arc length pass through NumFormat only, so they appear
                        ' without local-unit conversion. Vertex 2 z is an angle in radians, and
                        ' x*z is radius times angle. For example, r=2 and z=π/2 give 3.1416.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(629) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1970) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1971) & ": " & _
                                ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(1972) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & MsgLoaderImp.GetMsg(627) & " " & NumFormat.MyOutFormat(entToRet.get_VertexCoords(2).x, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(630) & " " & NumFormat.MyOutFormat(entToRet.get_VertexCoords(2).x * entToRet.get_VertexCoords(2).z, dec_mis) & _
                                vbCrLf & MsgLoaderImp.GetMsg(631) & " " & NumFormat.MyOutFormat(RadToUAng(entToRet.get_VertexCoords(2).z), dec_ang) & " " & TxtUAng()
                        ' Here the block line follows the angle line, which was converted through
                        ' RadToUAng.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  tore 
                    '-----------------------------------
                    Case 5
                        ' This case shows only the position of vertex 1, under labels 1974 to
                        ' 1976, and no measures.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(632) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1974) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1975) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1976) & ": " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord)
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  spezzata 
                    '-----------------------------------
                    Case 6
                        ' The length comes from LunghezzaSpezzata(False) and is shown under
                        ' message 635, after the line for message 634.
                        dxAppo = entToRet.LunghezzaSpezzata(False)
                        ' Here message 605 is followed by ": " instead of the single space used in
                        ' the other cases. Message 634 shows z of vertex 1 converted with dec_mis,
                        ' so it is formatted as a measure, not as a coordinate.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(633) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & ": " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(634) & " " & _
                            ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(635) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dxAppo, dec_mis)
                        ' Flags = 0 selects message 636; any other value selects 637.
                        If entToRet.Flags = 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(636)
                        Else
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(637)
                        End If
                        ' The block line comes after the 636 or 637 line.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  poligono 
                    '-----------------------------------
                    Case 7
                        ' Return value is the area; dyAppo receives the length shown under message
                        ' 639.
                        dxAppo = entToRet.AreaPoligono(dyAppo, 0, 0)
                        ' The area is shown first, under 1973, then the length under 639. Both
                        ' values come from the single AreaPoligono call above.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(638) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1973) & " " & ModUniMeasure.AreaFromMeterToLocalUnit(dxAppo, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(639) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dyAppo, dec_mis)
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  faccia 3D 
                    '-----------------------------------
                    Case 8
                        ' AreaPoligono must run first: when Flags is not zero, the length it
                        ' writes into dyAppo is the one shown.
                        dxAppo = entToRet.AreaPoligono(dyAppo, 0, 0)
                        ' With Flags = 0 the length is recomputed as a polyline length, and no
                        ' area is printed in that branch.
                        If entToRet.Flags = 0 Then
                            ' Flags is tested twice in a row with the same condition: the first
                            ' test chooses the length value and the second chooses the layout.
                            dyAppo = entToRet.LunghezzaSpezzata(False)
                        End If
                        If entToRet.Flags = 0 Then
                            ' Flags = 0 layout: only the layer and the polyline length, followed
                            ' by message 641.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(640) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(639) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dyAppo, dec_mis)
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(641)
                        Else
                            ' Layout for any other Flags value: the area under 1973 and the
                            ' AreaPoligono length under 639, followed by message 642.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(640) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1973) & " " & ModUniMeasure.AreaFromMeterToLocalUnit(dxAppo, dec_mis) & vbCrLf & MsgLoaderImp.GetMsg(639) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dyAppo, dec_mis)
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(642)

                        End If
                        ' Both layouts end with the same optional block line.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  triangolo 3D 
                    '-----------------------------------
                    Case 9
                        ' Fills both arguments with two areas, shown under messages 647 and 648.
                        entToRet.AreaFaccia3D(dxAppo, dyAppo)
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(643) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(644) & " " & _
                                ModUniMeasure.ValueFromMeterToLocalUnit((entToRet.get_VertexCoords(1).x + entToRet.get_VertexCoords(2).x + entToRet.get_VertexCoords(3).x) / 3, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(645) & " " & ModUniMeasure.ValueFromMeterToLocalUnit((entToRet.get_VertexCoords(1).y + entToRet.get_VertexCoords(2).y + entToRet.get_VertexCoords(3).y) / 3, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(646) & " " & ModUniMeasure.ValueFromMeterToLocalUnit((entToRet.get_VertexCoords(1).z + entToRet.get_VertexCoords(2).z + entToRet.get_VertexCoords(3).z) / 3, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(647) & " " & ModUniMeasure.AreaFromMeterToLocalUnit(dxAppo, dec_mis) & vbCrLf & _
                                MsgLoaderImp.GetMsg(648) & " " & ModUniMeasure.AreaFromMeterToLocalUnit(dyAppo, dec_mis)
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  punto notevole 
                    '-----------------------------------
                    Case 10
                        ' Only vertex 1 is shown, under labels 1977 to 1979. The symbol case uses
                        ' the same labels for its vertex 2.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1387) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                         layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1977) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                         MsgLoaderImp.GetMsg(1978) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                         MsgLoaderImp.GetMsg(1979) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord)
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  vettore 
                    '-----------------------------------
                    Case 11
                        ' The components run from vertex 1 to vertex 2, exactly as in the distance
                        ' case. The vector text differs only in its header message 1388 and the
                        ' lines appended after the If.
                        dxAppo = entToRet.get_VertexCoords(2).x - entToRet.get_VertexCoords(1).x : dyAppo = entToRet.get_VertexCoords(2).y - entToRet.get_VertexCoords(1).y : dzAppo = entToRet.get_VertexCoords(2).z - entToRet.get_VertexCoords(1).z
                        ' Fills dyxsegnoAppo in radians, which RadToUAng converts for display
                        ' below.
                        ThpCAD.Azimut(dxAppo, dyAppo, dyxsegnoAppo)
                        fLunghAppo = Math.Sqrt(dxAppo * dxAppo + dyAppo * dyAppo)
                        ' A zero horizontal length switches to the branch ending with message 624,
                        ' so the slope division never gets a zero divisor.
                        If fLunghAppo <> 0 Then
                            ' Vector text with the slope line. The name, the optional code line
                            ' and the block line are appended after the If, whichever branch ran.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1388) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                                layToRet.Nome & vbCrLf & _
                                MsgLoaderImp.GetMsg(1967) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1968) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1969) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1967) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1968) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).y, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1969) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).z, dec_coord) & vbCrLf & _
                                MsgLoaderImp.GetMsg(621) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(fLunghAppo, dec_mis) & vbCrLf & _
                                MsgLoaderImp.GetMsg(1386) & " " & NumFormat.MyOutFormat(RadToUAng(dyxsegnoAppo), dec_ang) & " " & TxtUAng() & vbCrLf & _
                                MsgLoaderImp.GetMsg(623) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dzAppo, dec_mis) & vbCrLf & _
                                MsgLoaderImp.GetMsg(622) & " " & NumFormat.MyOutFormat(dzAppo / fLunghAppo * 100, dec_mis) & "%"
                        Else
                            ' This matches the branch above except that message 624 replaces the
                            ' slope line.
                            StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1388) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                             layToRet.Nome & vbCrLf & _
                             MsgLoaderImp.GetMsg(1967) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).x, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1968) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).y, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1969) & "1 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(1).z, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1967) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1968) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).y, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1969) & "2 : " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).z, dec_coord) & vbCrLf & _
                             MsgLoaderImp.GetMsg(621) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(fLunghAppo, dec_mis) & vbCrLf & _
                             MsgLoaderImp.GetMsg(1386) & " " & NumFormat.MyOutFormat(RadToUAng(dyxsegnoAppo), dec_ang) & " " & TxtUAng() & vbCrLf & _
                             MsgLoaderImp.GetMsg(623) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dzAppo, dec_mis) & vbCrLf & _
                             MsgLoaderImp.GetMsg(624)
                        End If
                        ' Message 604 is joined to Stri with no space here, unlike the polyline
                        ' and spline cases.
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(604) & entToRet.Stri
                        ' Vertex 3 x holds a code from 1 to 3 selecting the message shown; any
                        ' other value adds no line.
                        If entToRet.get_VertexCoords(3).x = 1 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1980)
                        ElseIf entToRet.get_VertexCoords(3).x = 2 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1981)
                        ElseIf entToRet.get_VertexCoords(3).x = 3 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1982)
                        End If
                        ' The block line comes after the optional line for messages 1980 to 1982.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  testo 
                    '-----------------------------------
                    Case 12
                        ' Text height is read from z of vertex 10.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1983) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1984) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(10).z, dec_mis)
                        ' Flags 1 to 3 select a message; other values add nothing.
                        If entToRet.Flags = 1 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1985)
                        ElseIf entToRet.Flags = 2 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1986)
                        ElseIf entToRet.Flags = 3 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1987)
                        End If
                        ' The block line follows the optional line chosen by Flags.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  polilinea 
                    '-----------------------------------
                    Case 13
                        ' Polyline length, from the same LunghezzaSpezzata(False) call used by
                        ' cases 6 and 15.
                        dxAppo = entToRet.LunghezzaSpezzata(False)
                        ' Length here goes through NumFormat only, so it is shown without
                        ' local-unit conversion.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1988) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(630) & " " & NumFormat.MyOutFormat(dxAppo, dec_mis)
                        ' The name comes from Stri and follows message 604 with a space.
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(604) & " " & entToRet.Stri
                        ' The code selecting messages 1980-1982 is stored in x of the vertex one
                        ' past Num. Values other than 1, 2 or 3 add nothing.
                        If entToRet.get_VertexCoords(entToRet.Num + 1).x = 1 Then
                            ' VertexCoords must hold index Num + 1 for this read, so the vertex
                            ' array needs one slot beyond its Num vertices.
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1980)
                        ElseIf entToRet.get_VertexCoords(entToRet.Num + 1).x = 2 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1981)
                        ElseIf entToRet.get_VertexCoords(entToRet.Num + 1).x = 3 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1982)
                        End If
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  simbolo 
                    '-----------------------------------
                    Case 14
                        ' Insertion point is vertex 2, not vertex 1.
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1989) & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & _
                            layToRet.Nome & vbCrLf & MsgLoaderImp.GetMsg(1984) & " " & entToRet.Stri & vbCrLf & MsgLoaderImp.GetMsg(1977) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).x, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1978) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).y, dec_coord) & vbCrLf & _
                            MsgLoaderImp.GetMsg(1979) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(entToRet.get_VertexCoords(2).z, dec_coord)

                        ' The block line comes after the insertion point, whose labels are shared
                        ' with case 10.
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                    '-----------------------------------
                    '  spline
                    '-----------------------------------
                    Case 15
                        ' Spline length. Unlike the polyline case, it goes through
                        ' ValueFromMeterToLocalUnit before display.
                        dxAppo = entToRet.LunghezzaSpezzata(False)
                        StriList = MsgLoaderImp.GetMsg(619) & vbCrLf & MsgLoaderImp.GetMsg(1990) & _
                            vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & layToRet.Nome & _
                            vbCrLf & MsgLoaderImp.GetMsg(630) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dxAppo, dec_mis)
                        ' The name comes from Stri. Unlike polylines and vectors, no code line for
                        ' messages 1980 to 1982 is read for splines.
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(604) & " " & entToRet.Stri
                        If entToRet.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(625) & " " & entToRet.NumBlocco.ToString.Trim()
                        End If
                End Select
            ' Boundary: the area and length come from AreaPoligono called with the boundary's
            ' vertex count and vertex array, not from a method on a drawing entity.
            Case 3
                '-----------------------------------
                '  contorno
                '-----------------------------------
                Dim ctrToRet As CubeDoc.Contorno = Contorni1.ContornoByIndex(Indice)
                ' nV and vertex1 are both read from the boundary and passed together to
                ' AreaPoligono.
                Dim nV As Short = ctrToRet.NumV
                Dim vertex1() As Types.co3d = ctrToRet.vertex
                ' xb and yb start at 0 before they are passed to AreaPoligono along with BaricX
                ' and BaricY.
                Dim xb As Double = 0
                Dim yb As Double = 0
                Dim Area_fSignato As Double
                Dim BaricX As Double
                Dim BaricY As Double
                ' Boundary area comes back signed, so its sign follows the winding of the
                ' vertices. Only its absolute value is shown below. dyAppo is filled with the
                ' length shown under message 639.
                Area_fSignato = AreaPoligono(nV, vertex1, dyAppo, xb, yb, BaricX, BaricY)
                ' Header message 2550 sits between dashes. The type line, if any, follows directly
                ' below it.
                StriList = "- " & MsgLoaderImp.GetMsg(2550) & " -"
                ' Boundary types 8, 9 and any value above 11 add no type line.
                Select Case ctrToRet.Tipo
                    ' Each matched type adds exactly one line. The handled codes are 1 to 7, 10
                    ' and 11.
                    Case 1
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2551)
                    Case 2
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(569)
                    Case 3
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(570)
                    Case 4
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(571)
                    Case 5
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2573)
                    Case 6
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2571)
                    Case 7
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2597)
                    Case 10
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2598)
                    Case 11
                        StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2599)
                End Select
                ' The layer index is read from the boundary's lowercase layer field.
                Dim layToret As Layer = Layers.LayerByIndex(ctrToRet.layer)

                ' A blank line separates the header and type line from the layer and name lines.
                StriList = StriList & vbCrLf & vbCrLf & MsgLoaderImp.GetMsg(605) & " " & layToret.Nome & vbCrLf & _
                    MsgLoaderImp.GetMsg(604) & " " & ctrToRet.Nome
                ' The length line is always present, whether or not the boundary is closed.
                StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(639) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(dyAppo, dec_mis)
                ' Area is shown only when the boundary counts as closed. Otherwise message 2600
                ' appears in brackets, even though the area was already computed above.
                If CalcDTM.ContornoChiuso(Indice) Then
                    ' The absolute value removes the winding sign. For example, a signed area of
                    ' -50 is shown as 50.
                    StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(1973) & " " & ModUniMeasure.AreaFromMeterToLocalUnit(Math.Abs(Area_fSignato), dec_mis)
                Else
                    StriList = StriList & vbCrLf & "(" & MsgLoaderImp.GetMsg(2600) & ")"
                End If
                ' A positive idLibretto links the boundary to a survey in the fieldbook.
                If ctrToRet.idLibretto > 0 Then
                    Dim iSurvey As Short
                    ' When GetSurveyCount gives 0, the loop body never runs and no survey line is
                    ' added.
                    Dim LastSurvey As Short = Fieldbook1.GetSurveyCount()
                    ' Surveys are numbered from 1. Every survey with a matching idLibretto adds
                    ' its own title line, so duplicates show more than once.
                    For iSurvey = 1 To LastSurvey
                        ' Every survey is fetched and compared. The loop does not stop at the
                        ' first match.
                        Dim surveyToLoad As CubeSurvey = Fieldbook1.SurveyByIndex(iSurvey)
                        If surveyToLoad.idLibretto = ctrToRet.idLibretto Then
                            ' Each matching survey's Titolo is appended after message 2601.
                            StriList = StriList & vbCrLf & MsgLoaderImp.GetMsg(2601) & " " & _
                                    surveyToLoad.Titolo
                        End If
                    Next iSurvey
                End If
            ' Raster image: the file name, layer, origin, scale factors, size in pixels and ground
            ' size.
            Case 4
                '-----------------------------------
                '  immagine raster
                '-----------------------------------
                Dim rasterIMGtoret As Types.RasterImage = EntRast1.EntRasterByIndex(Indice)
                ' The layer comes from the index stored on the raster image. The ground sizes
                ' below multiply the bitmap's pixel size by the matching scale factor. For
                ' example, 1000 pixels at 0.05 gives 50 before unit conversion.
                Dim laytoret As Layer = Layers.LayerByIndex(rasterIMGtoret.Layer)
                ' Keeps only the text after the last backslash. With no backslash, LastIndexOf
                ' gives -1, so the substring starts at 0 and the whole FileRaster string is shown.
                StriList = MsgLoaderImp.GetMsg(1599) & vbCrLf & rasterIMGtoret.FileRaster.Substring(rasterIMGtoret.FileRaster.LastIndexOf("\") + 1) & vbCrLf & vbCrLf & _
                    MsgLoaderImp.GetMsg(605) & " " & laytoret.Nome & vbCrLf & _
                    MsgLoaderImp.GetMsg(1600) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(rasterIMGtoret.Origine.x, dec_coord) & " (" & ModUniMeasure.UnitDistSymb & ")" & vbCrLf & _
                    MsgLoaderImp.GetMsg(1601) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(rasterIMGtoret.Origine.y, dec_coord) & " (" & ModUniMeasure.UnitDistSymb & ")" & vbCrLf & _
                    MsgLoaderImp.GetMsg(1602) & " " & NumFormat.MyOutFormat(rasterIMGtoret.FattScalaX, "0.000000", 0) & vbCrLf & _
                    MsgLoaderImp.GetMsg(1603) & " " & NumFormat.MyOutFormat(rasterIMGtoret.FattScalaY, "0.000000", 0) & vbCrLf & _
                    MsgLoaderImp.GetMsg(1604) & " " & rasterIMGtoret.Bmp.Width.ToString.Trim & vbCrLf & _
                    MsgLoaderImp.GetMsg(1605) & " " & rasterIMGtoret.Bmp.Height.ToString.Trim & vbCrLf & _
                    MsgLoaderImp.GetMsg(1606) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(rasterIMGtoret.Bmp.Width * rasterIMGtoret.FattScalaX, dec_mis) & " (" & ModUniMeasure.UnitDistSymb & ")" & vbCrLf & _
                    MsgLoaderImp.GetMsg(1607) & " " & ModUniMeasure.ValueFromMeterToLocalUnit(rasterIMGtoret.Bmp.Height * rasterIMGtoret.FattScalaY, dec_mis) & " (" & ModUniMeasure.UnitDistSymb & ")"
            Case Else
                ' An unknown Tipo clears any text the caller passed in.
                StriList = ""
        End Select

    End Sub
#End Region

End Class
