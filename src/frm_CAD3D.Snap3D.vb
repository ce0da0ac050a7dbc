' Draws a highlight for one entity of the active document in the 3D view, draws snap markers, and
' tests projected coordinates against the screen area. Every 3D point follows one path. It is
' shifted by R2S3D.OrigineVista3D, projected to view coordinates by From3Dto2DX and From3Dto2DY
' using the sines and cosines of R2S3D.AngOriz and R2S3D.AngVert, and turned into pixels by
' RealToScreenX3D and RealToScreenY3D. Each method recomputes those sines and cosines on entry, so
' the view state in R2S3D must be set before any call. Screen size and symbol size come from the
' shared rito object; highlights go to GBuffers.BufferGraphicTemp, while snap markers go to the
' buffer passed in.
Imports System.Drawing.Drawing2D

Imports CubeDoc.Types
Imports CubeOfficeAppCore

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

#Region "Dichiarazione Variabili"

#End Region


    ''' <summary>
    ''' Evidenzia l'elemento selezionato
    ''' </summary>
    ''' <param name="Snap_i"></param>
    ''' <remarks></remarks>
    Private Sub EvidenziaDin3D(ByVal Snap_i As Integer)

        'Dichiarazioni
        Dim PuntoX1_3D As Double
        Dim PuntoY1_3D As Double
        Dim PuntoX2_3D As Double
        Dim PuntoY2_3D As Double
        Dim PenCalc As Pen
        Dim PenNorth As Pen
        Dim Punti() As System.Drawing.Point
        Dim h As Integer

        'Var
        Dim WindowShow As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum

        ' The highlight is drawn only when the 3D window is the active one; in any other window
        ' the method just creates and disposes its pens.
        WindowShow = rito.getActiveWindow()


        Dim doc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
        Dim ptitopo As CubeDoc.CubeEntPuntiTopo = doc.GetPuntiTopo()
        Dim linetable As CubeDoc.CubeEntLineTableList = doc.GetLineTable()
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()


        'Variabili
        Dim SinAngO As Double = Math.Sin((R2S3D.AngOriz * Math.PI) / 200)
        ' Together with the sine above, this treats the view angles as gon: multiplying by PI and
        ' dividing by 200 maps 400 units to a full turn, so AngOriz = 100 gives PI/2, a sine of 1
        ' and a cosine of 0.
        Dim CosAngO As Double = Math.Cos((R2S3D.AngOriz * Math.PI) / 200)
        Dim SinAngV As Double = Math.Sin((R2S3D.AngVert * Math.PI) / 200)
        Dim CosAngV As Double = Math.Cos((R2S3D.AngVert * Math.PI) / 200)


        ' The dotted stroke uses the background colour of PicCAD3D, so where it lies over an
        ' entity already drawn in the same buffer, the dots show as gaps that mark the selection.
        PenCalc = New Pen(PicCAD3D.BackColor)
        PenCalc.Width = 3
        PenCalc.DashStyle = DashStyle.Dot

        PenNorth = New Pen(Color.Gray)
        PenNorth.Width = 1
        PenNorth.DashStyle = DashStyle.Dot

        If WindowShow = CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum.I3D Then
            Try

                'Dichiarazioni
                Dim myPoint3D As CubeDoc.CubeEntDisPianta

                ' Any exception raised while reading the entity at Snap_i or drawing it is caught
                ' below and shown in a message box instead of propagating to the caller.
                myPoint3D = EntDisPianta

                ' The entity type decides how its vertices are read and drawn; types with no Case
                ' draw nothing.
                Select Case myPoint3D.EntDisPiantaByIndex(Snap_i).EntityType

                    '-----------
                    'Linee
                    Case CubeDoc.Types.EntityTypeEnum.Line, CubeDoc.Types.EntityTypeEnum.QuotaTotale

                        ' Both endpoints are the first two vertices. Each is shifted to the view
                        ' origin and projected to view coordinates, which RealToScreenX3D/Y3D turn
                        ' into pixels in the DrawLine call.
                        PuntoX1_3D = From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                        PuntoY1_3D = From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z)
                        PuntoX2_3D = From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z - R2S3D.OrigineVista3D.z)
                        PuntoY2_3D = From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z - R2S3D.OrigineVista3D.z)

                        GBuffers.BufferGraphicTemp.DrawLine(PenCalc, R2S3D.RealToScreenX3D(PuntoX1_3D), R2S3D.RealToScreenY3D(PuntoY1_3D), R2S3D.RealToScreenX3D(PuntoX2_3D), R2S3D.RealToScreenY3D(PuntoY2_3D))

                    '-----------
                    'Cerchi
                    Case CubeDoc.Types.EntityTypeEnum.Circle

                        ' The circle is sampled at 401 points, with vertex 1 as the centre and the
                        ' x of vertex 2 as the radius. Step h gives the angle h*PI/200, so h runs
                        ' from 0 to 2*PI. The offset is radius*sin on x and radius*cos on y, with
                        ' z kept at the centre height, so the circle lies in a horizontal plane.
                        ' For h = 100 the angle is PI/2, and the point is the centre moved by the
                        ' radius along x.
                        ReDim Punti(400)
                        For h = 0 To 400
                            Punti(h).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Sin((Math.PI / 200) * h)), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Cos((Math.PI / 200) * h)), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                            Punti(h).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Sin((Math.PI / 200) * h)), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Cos((Math.PI / 200) * h)), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z))

                        Next h

                        ' DrawPolygon closes the outline from the last point back to the first.
                        GBuffers.BufferGraphicTemp.DrawPolygon(PenCalc, Punti)
                    '----------------
                    'Archi
                    Case CubeDoc.Types.EntityTypeEnum.Arco

                        ' For the arc, vertex 2 holds the radius in x, the start angle in y and
                        ' the sweep in z, both used as radians by Math.Sin. Step h adds
                        ' sweep/400*h, so h = 0 is the start and h = 400 the end. Adding PI/2
                        ' turns the offset into radius*cos(a) on x and -radius*sin(a) on y, where
                        ' a is the current angle. With a = 0 the point is the centre plus the
                        ' radius along x.
                        ReDim Punti(400)
                        For h = 0 To 400
                            Punti(h).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Sin(myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z / 400) * h + (Math.PI / 2))), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Cos(myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z / 400) * h + (Math.PI / 2))), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z))
                            Punti(h).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).x - R2S3D.OrigineVista3D.x + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Sin(myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z / 400) * h + (Math.PI / 2))), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).y - R2S3D.OrigineVista3D.y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).x * Math.Cos(myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).y + (myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(2).z / 400) * h + (Math.PI / 2))), myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(1).z - R2S3D.OrigineVista3D.z))

                        Next h

                        ' DrawLines leaves the arc open, unlike the circle drawn with DrawPolygon.
                        GBuffers.BufferGraphicTemp.DrawLines(PenCalc, Punti)

                    '-----------
                    'Polilinee
                    Case CubeDoc.Types.EntityTypeEnum.Polilinea, CubeDoc.Types.EntityTypeEnum.Celerita, CubeDoc.Types.EntityTypeEnum.Sezione, CubeDoc.Types.EntityTypeEnum.Testo, CubeDoc.Types.EntityTypeEnum.Simbolo, CubeDoc.Types.EntityTypeEnum.Distacco

                        ' These types are drawn as one open chain through Num vertices. The
                        ' 1-based VertexCoords(1..Num) fill the 0-based Punti(0..Num-1), so Num
                        ' alone sets the array size.
                        ReDim Punti(myPoint3D.EntDisPiantaByIndex(Snap_i).Num - 1)
                        For h = 1 To myPoint3D.EntDisPiantaByIndex(Snap_i).Num
                            Punti(h - 1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z))
                            Punti(h - 1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z))
                        Next h
                        GBuffers.BufferGraphicTemp.DrawLines(PenCalc, Punti)

                    '-----------
                    'Piani
                    Case CubeDoc.Types.EntityTypeEnum.Piano

                        ' A plane is drawn from its first three vertices only; the fourth slot of
                        ' Punti is set to the first point afterwards, so DrawLines closes the
                        ' triangle.
                        ReDim Punti(3)
                        For h = 1 To 3
                            Punti(h - 1).X = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z))
                            Punti(h - 1).Y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z))
                        Next h
                        Punti(3) = Punti(0)
                        GBuffers.BufferGraphicTemp.DrawLines(PenCalc, Punti)
                    '-----------
                    'Bussole
                    Case CubeDoc.Types.EntityTypeEnum.RefNord

                        ' h takes 1, 3 and 5, so the north reference draws three separate segments
                        ' between vertex pairs 1-2, 3-4 and 5-6, reading six vertices in all.
                        For h = 1 To 6 Step 2

                            ' Each call projects vertex h for the start of the segment and vertex
                            ' h + 1 for its end.
                            GBuffers.BufferGraphicTemp.DrawLine(PenCalc, R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h).z - R2S3D.OrigineVista3D.z)),
                                                                R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).z - R2S3D.OrigineVista3D.z)), R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).x - R2S3D.OrigineVista3D.x, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).y - R2S3D.OrigineVista3D.y, myPoint3D.EntDisPiantaByIndex(Snap_i).VertexCoords(h + 1).z - R2S3D.OrigineVista3D.z)))
                        Next h

                End Select

            Catch ex As Exception
                ' The error box joins the exception text with message 475 and uses message 458 as
                ' its caption; execution then continues to the disposal of the pens.
                System.Windows.Forms.MessageBox.Show(ex.Message & vbNewLine & AppShared.MsgLoader.GetMsg(475), AppShared.MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End If


        'Dispose degli oggetti utilizzati
        PenCalc.Dispose()
        PenNorth.Dispose()


    End Sub

    ''' <summary>
    ''' Disegna simbolo snap
    ''' </summary>
    ''' <param name="TipoSnap"></param>
    ''' <param name="PtoCur"></param>
    ''' <param name="BufferGr"></param>
    ''' <remarks></remarks>
    Private Sub DisegnaSimboloSnap3D(ByVal TipoSnap As Short, ByVal PtoCur As CubeDoc.Types.co3d, ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics)

        ' Draws the marker of one snap mode at the 3D point PtoCur on BufferGr. The point is
        ' projected like any vertex, a shape sized by rito.DimSimbOsnap is centred on its pixel
        ' position, and a gray Arial 9 label from the message table is written beside it. TipoSnap
        ' values with no Case draw nothing, and the font and pen are still released.
        Dim PenC As Pen
        Dim PuntoView2D As CubeDoc.Types.co2d
        Dim Font As New Font("Arial", 9)

        'Variabili
        Dim SinAngO As Double = Math.Sin((R2S3D.AngOriz * Math.PI) / 200)
        Dim CosAngO As Double = Math.Cos((R2S3D.AngOriz * Math.PI) / 200)
        Dim SinAngV As Double = Math.Sin((R2S3D.AngVert * Math.PI) / 200)
        Dim CosAngV As Double = Math.Cos((R2S3D.AngVert * Math.PI) / 200)


        'Calcolo punto su proiezione quotata
        PuntoView2D.x = From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, PtoCur.x - R2S3D.OrigineVista3D.x, PtoCur.y - R2S3D.OrigineVista3D.y, PtoCur.z - R2S3D.OrigineVista3D.z)
        ' PuntoView2D holds view coordinates, not pixels; every case converts them with
        ' RealToScreenX3D/Y3D at drawing time.
        PuntoView2D.y = From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, PtoCur.x - R2S3D.OrigineVista3D.x, PtoCur.y - R2S3D.OrigineVista3D.y, PtoCur.z - R2S3D.OrigineVista3D.z)

        ' The marker colour is entry 40 of the global colour table, drawn with a solid pen 2 wide.
        PenC = New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(40)) 'Crea penna
        PenC.Width = 2
        PenC.DashStyle = DashStyle.Solid

        Select Case TipoSnap

            Case 1 '---> Quadrato

                ' Example with DimSimbOsnap = 10 and the point at pixel (100, 50): the square
                ' spans x 95 to 105 and y 45 to 55. In every case the label starts at (110, 35),
                ' one symbol size to the right of the point and one and a half above it.
                BufferGr.DrawRectangle(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), rito.DimSimbOsnap, rito.DimSimbOsnap)
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(1870), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 2 '---> Fine (esteso circolo)

                ' A circle of diameter DimSimbOsnap, with a horizontal and a vertical stroke
                ' through its centre, each as long as the diameter.
                BufferGr.DrawEllipse(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), rito.DimSimbOsnap, rito.DimSimbOsnap)
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2))
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(476), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 3 '---> Triangolo

                ' Three strokes form a triangle whose apex lies half a symbol size toward smaller
                ' y and whose base lies half a size toward larger y.
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2))
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(477), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 4 '---> Centro (cerchietto)

                BufferGr.DrawEllipse(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), rito.DimSimbOsnap, rito.DimSimbOsnap)
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(478), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 5 '---> Perpendicolare

                ' A diamond whose corners sit Convert.ToInt16(DimSimbOsnap / 1.5) from the centre
                ' on each axis. That call rounds to the nearest whole number, with halves going to
                ' even, so a size of 10 gives 6.67 and a half-diagonal of 7, and a size of 12
                ' gives 8.
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) + Convert.ToInt16(rito.DimSimbOsnap / 1.5))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) + Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenX3D(PuntoView2D.x) + Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenY3D(PuntoView2D.y))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) + Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) - Convert.ToInt16(rito.DimSimbOsnap / 1.5))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) - Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenX3D(PuntoView2D.x) - Convert.ToInt16(rito.DimSimbOsnap / 1.5), R2S3D.RealToScreenY3D(PuntoView2D.y))
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(479), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 8 '---> Endpoint

                ' Four strokes: the left edge and the bottom edge of a square of side
                ' DimSimbOsnap, a horizontal stroke from the left edge to the centre, and a
                ' vertical stroke from the centre to the bottom edge.
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(482), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))


            Case 12

                ' The same four strokes as the endpoint marker, plus a diagonal from the centre to
                ' the corner at larger x and smaller y.
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y) + (rito.DimSimbOsnap / 2))
                BufferGr.DrawLine(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x), R2S3D.RealToScreenY3D(PuntoView2D.y), R2S3D.RealToScreenX3D(PuntoView2D.x) + (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2))
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(486), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

            Case 14

                ' The same circle as case 4; only the label text differs.
                BufferGr.DrawEllipse(PenC, R2S3D.RealToScreenX3D(PuntoView2D.x) - (rito.DimSimbOsnap / 2), R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap / 2), rito.DimSimbOsnap, rito.DimSimbOsnap)
                BufferGr.DrawString(AppShared.MsgLoader.GetMsg(488), Font, Brushes.Gray, R2S3D.RealToScreenX3D(PuntoView2D.x) + rito.DimSimbOsnap, R2S3D.RealToScreenY3D(PuntoView2D.y) - (rito.DimSimbOsnap * 1.5))

        End Select

        ' The font and the pen are created on each call, so they are disposed here.
        Font.Dispose()
        PenC.Dispose()


    End Sub

    ''' <summary>
    ''' Verifica se l'entità è al di fuori dello schermo
    ''' </summary>
    ''' <param name="xpar"></param>
    ''' <param name="Ypar"></param>
    ''' <param name="Xfin"></param>
    ''' <param name="Yfin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OutOfScreen3D(ByVal xpar As Single, ByVal Ypar As Single, ByVal Xfin As Single, ByVal Yfin As Single, ByVal Clip As Boolean) As Boolean

        ' Returns True when the segment from (xpar, Ypar) to (Xfin, Yfin) cannot be seen in the
        ' rectangle from (0, 0) to (rito.FinX3D, rito.FinY3D). In VB, And binds tighter than Or,
        ' so this first test means both ends lie beyond the same edge. For example, xpar = -5 and
        ' Xfin = -1 are both left of the screen, so the segment is out with no further checks.
        If xpar < 0 And Xfin < 0 Or Ypar < 0 And Yfin < 0 Or xpar > rito.FinX3D And Xfin > rito.FinX3D Or Ypar > rito.FinY3D And Yfin > rito.FinY3D Then
            OutOfScreen3D = True
        ElseIf (xpar < 0 Or xpar > rito.FinX3D Or Xfin < 0 Or Xfin > rito.FinX3D Or Ypar < 0 Or Ypar > rito.FinY3D Or Yfin < 0 Or Yfin > rito.FinY3D) AndAlso (rito.ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, 0, rito.FinX3D, 0) = False And rito.ScreenIntersection(xpar, Ypar, Xfin, Yfin, rito.FinX3D, 0, rito.FinX3D, rito.FinY3D) = False And rito.ScreenIntersection(xpar, Ypar, Xfin, Yfin, rito.FinX3D, rito.FinY3D, 0, rito.FinY3D) = False And rito.ScreenIntersection(xpar, Ypar, Xfin, Yfin, 0, rito.FinY3D, 0, 0) = False) Then
            ' Reached when at least one end lies outside and the segment crosses none of the four
            ' edges, tested as top, right, bottom and left. The four calls are joined with And,
            ' not AndAlso, so all of them are evaluated. Example on an 800 by 600 screen: the
            ' segment from (-10, 5) to (5, -10) has its ends beyond different edges, yet it only
            ' passes outside the top-left corner, so no edge is crossed and the result is True.
            OutOfScreen3D = True
        Else
            'Ritaglia la linea per paesaggio (se attivo)
            If Clip = True Then
                ' A segment with both ends inside, or one that crosses an edge, counts as visible.
                ' Only then, and only when Clip is True, are its four coordinates passed to
                ' rito.ClipLine.
                rito.ClipLine(xpar, Ypar, Xfin, Yfin)
            End If
            OutOfScreen3D = False
        End If

    End Function


    ''' <summary>
    ''' Projects a 3D point to pixels the same way the drawing code does. It reports True when
    ''' either pixel coordinate falls strictly outside -9999999 to 9999999, so values exactly on
    ''' those bounds count as inside.
    ''' </summary>
    Private Function OutOfLimit3D(ByVal PosX As Double, ByVal PosY As Double, ByVal PosZ As Double) As Boolean

        Dim PuntoView2D As CubeDoc.Types.co2d

        'Variabili
        Dim SinAngO As Double = Math.Sin((R2S3D.AngOriz * Math.PI) / 200)
        Dim CosAngO As Double = Math.Cos((R2S3D.AngOriz * Math.PI) / 200)
        Dim SinAngV As Double = Math.Sin((R2S3D.AngVert * Math.PI) / 200)
        Dim CosAngV As Double = Math.Cos((R2S3D.AngVert * Math.PI) / 200)


        ' Unlike the snap marker code, PuntoView2D here receives pixel coordinates already passed
        ' through RealToScreenX3D/Y3D, so the limit test applies to screen positions.
        PuntoView2D.x = R2S3D.RealToScreenX3D(From3Dto2DX(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, PosX - R2S3D.OrigineVista3D.x, PosY - R2S3D.OrigineVista3D.y, PosZ - R2S3D.OrigineVista3D.z))
        PuntoView2D.y = R2S3D.RealToScreenY3D(From3Dto2DY(R2S3D.DistPtoVis, SinAngO, SinAngV, CosAngO, CosAngV, PosX - R2S3D.OrigineVista3D.x, PosY - R2S3D.OrigineVista3D.y, PosZ - R2S3D.OrigineVista3D.z))

        If PuntoView2D.x < -9999999 Or PuntoView2D.x > 9999999 Or PuntoView2D.y < -9999999 Or PuntoView2D.y > 9999999 Then
            OutOfLimit3D = True
        Else
            OutOfLimit3D = False
        End If
    End Function

End Class
