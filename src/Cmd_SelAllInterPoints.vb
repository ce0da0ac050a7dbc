' Selects the survey points that lie inside selected contours, polylines and circles. On the
' confirming call it copies each selected shape's vertices into a ListOfVertex tagged with the
' shape kind. It then tests every point against every list and sets Sel on each point found
' inside. Only graphic entities are deselected afterwards, so the chosen points stay selected.
Imports CubeDoc.Types
Imports AppShared
Imports CubeOfficeAppCore

Public Class Cmd_SelAllInterPoints
    Inherits CmdBaseClass

    ''' <summary>
    ''' Holds one shape's vertices in a 0-based list. EntType tells the tests below whether the list
    ''' came from a contour, a polyline or a circle.
    ''' </summary>
    Public Class ListOfVertex
        Public Enum VertexType
            Contorno = 0
            EntGraficaPoli = 1
            EntGraficaCerchio = 2
        End Enum
        Public ListOfVertices As New List(Of CubeDoc.Types.co3d)
        Public EntType As VertexType
    End Class

    Public Shared Sub selezionaPuntiInterni(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Contorni As CubeDoc.CubeContorni)
        Dim Punti As CubeDoc.CubePuntiTopo = var_global.getActiveDocument.GetPuntiTopo
        Dim VerticedeiContorni As New List(Of ListOfVertex)

        ' Step 1 only gathers the selection; the work runs on the step-2 call that carries the
        ' confirm entry.
        If CmdIS.VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
            Exit Sub
        End If
        If (CmdIS.VarCmdS = 2) And (StriCmd = AppShared.MsgLoader.GetMsg(601)) Then
            ' An active contour selection is required; without one the state steps back so that
            ' selection restarts.
            If Not (SelezioneAttiva(SystemTypes.ST_CONTORNO)) Then
                MessageBox.Show(MsgLoader.GetMsg(2713), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                CmdIS.VarCmdS = CmdIS.VarCmdS - 1
                Exit Sub
            Else
                Dim MaxCont As Integer = Contorni.GetCount()
                Dim ii, jj As Integer
                Dim Contorno As CubeDoc.Contorno

                For ii = 1 To MaxCont
                    Contorno = Contorni.ContornoByIndex(ii)
                    ' Only selected contours with Tipo above 0 and a vertex array are used, and
                    ' their vertices are copied from 1-based indexes 1 to NumV.
                    If ((Contorno.Tipo > 0) And Contorno.sel) Then
                        If (Not (IsNothing(Contorno.vertex))) Then 'proviamo ad eliminare un eccezione
                            Dim ListOfContour As ListOfVertex = New ListOfVertex
                            ListOfContour.EntType = ListOfVertex.VertexType.Contorno
                            For jj = 1 To Contorno.NumV
                                ListOfContour.ListOfVertices.Add(Contorno.vertex(jj))
                            Next
                            VerticedeiContorni.Add(ListOfContour)
                        End If
                    End If
                Next

                'prima provo con gli elementi grafici lineari

                Dim MaxElemTwo As Integer = entGrafiche.GetCount()
                For ii = 1 To MaxElemTwo
                    Dim EntGrafica As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(ii)

                    If EntGrafica.EntityType = CubeDoc.Types.EntityTypeEnum.DE_POLI Or EntGrafica.EntityType = CubeDoc.Types.EntityTypeEnum.DE_CIRCLE Then


                        ' Deleted entities are skipped even when they are still marked as
                        ' selected.
                        If Not (EntGrafica.isDeleted) And (EntGrafica.Sel) Then
                            Dim ListOfSegment As ListOfVertex = New ListOfVertex
                            If EntGrafica.EntityType = CubeDoc.Types.EntityTypeEnum.DE_POLI Then ListOfSegment.EntType = ListOfVertex.VertexType.EntGraficaPoli
                            If EntGrafica.EntityType = CubeDoc.Types.EntityTypeEnum.DE_CIRCLE Then ListOfSegment.EntType = ListOfVertex.VertexType.EntGraficaCerchio
                            For jj = 1 To EntGrafica.VertexCount

                                ListOfSegment.ListOfVertices.Add(EntGrafica.VertexCoords(jj))
                            Next
                            VerticedeiContorni.Add(ListOfSegment)
                        End If
                    End If
                Next

                'ora verifico quali sono i punti dentro

                Dim MaxPTS As Integer = Punti.GetCount()

                For ii = 1 To MaxPTS
                    Dim LocPoint = Punti.PointByIndex(ii)
                    For Each itemContorno As ListOfVertex In VerticedeiContorni

                        If itemContorno.EntType = ListOfVertex.VertexType.EntGraficaCerchio Then
                            'Select the point if it is inside the circle mode
                            Dim distance As Double = itemContorno.ListOfVertices(1).x * itemContorno.ListOfVertices(1).x
                            If (Math.Abs(itemContorno.ListOfVertices(0).Dist2DSquared(LocPoint.Pos)) <= (distance + var_global.Teta / 10)) Then
                                LocPoint.Sel = True
                            End If
                        End If
                        ' Every list, circles included, is also tested with PtoInside, and a
                        ' result above 1 selects the point. Points are never deselected here, so
                        ' points already selected stay selected.
                        If (CubeDoc.CubeGeomUtils.PtoInside(itemContorno.ListOfVertices, LocPoint.Pos.x, LocPoint.Pos.y, var_global.Teta, False) > 1) Then
                            LocPoint.Sel = True
                        End If
                    Next
                Next
                entGrafiche.UnselectAll()
                Rito_ResettaComandi.ResettaComandi()
                RigeneraGrafica(False, False)
            End If
        End If
    End Sub
End Class
