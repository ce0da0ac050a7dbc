' Holds the form's polygon and text-box geometry helpers together with two commands, one that
' builds a perimeter from points and one that imports a DAT file. Vertex arrays of co3d and co2d
' are read from index 1 to NumVert, and index 0 is never read. AreaPoligono2D copies its 2D input
' into a 3D array and hands it to AreaPoligono. RettangoloTestoPuntoTopo measures label text with
' the graphics buffers and scale factors of the active 2D or 3D window. ImportaFileDat first
' settles survey name clashes, then calls the importer, then refreshes only the parts the importer
' flags.
#Region "Imports"

Imports System
Imports System.Convert
Imports System.Drawing
Imports System.Math
Imports System.Runtime.InteropServices
Imports CubeDoc
Imports CubeDoc.Types

Imports System.Windows.Forms

Imports CubeOfficeAppCore.StringUtils
Imports CubeOfficeAppCore.PathUtils
Imports CubeDoc.PregeoDefs
Imports CubeOfficeAppCore.PregeoUtils


Imports VB = Microsoft.VisualBasic

Imports CubeOfficeAppCore.CoordUtils
Imports CubeOfficeAppCore.SurveysUtils

Imports AppShared.Win32Api

#End Region ' Imports

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements CubeOfficeAppCore.RitoInterfaceDef

#Region "Funzioni geometriche"

    ''' <summary>
    ''' Computes the area with the trapezoid (shoelace) sum (xJ - xI) * (yJ + yI) / 2 over every
    ''' edge, and z is ignored. For the square (0,0),(1,0),(1,1),(0,1) the terms are 0, 0, -1 and 0,
    ''' so Abs gives an area of 1 and the perimeter is 4. BaricX and BaricY are the plain mean of
    ''' the vertices, here (0.5, 0.5), not the area centroid.
    ''' </summary>
    Public Overloads Shared Function AreaPoligono(ByVal NumVert As Integer, ByVal Vertex() As co3d, Optional ByRef Perimetro As Double = 0, Optional ByVal PaggX As Double = 0, Optional ByVal PaggY As Double = 0, Optional ByRef BaricX As Double = 0, Optional ByRef BaricY As Double = 0) As Double


        Dim I As Integer
        Dim J As Integer
        Dim Area As Double

        Area = 0
        Perimetro = 0
        ' With fewer than two vertices the area and perimeter are 0 and BaricX/BaricY keep the
        ' caller's values. With exactly two vertices the area is 0 and the perimeter is twice the
        ' segment length.
        If NumVert < 2 Then
            AreaPoligono = 0
            Perimetro = 0
            Exit Function
        End If
        ' The extra point is added only when one of its coordinates is nonzero, so a point at
        ' (0,0) cannot be appended. Vertex is passed ByVal, so ReDim Preserve replaces only the
        ' local reference and the caller's array keeps its size. The added point takes part in the
        ' closing edge and in the vertex mean.
        If (PaggX <> 0) Or (PaggY <> 0) Then
            NumVert = NumVert + 1
            ReDim Preserve Vertex(NumVert)
            Vertex(NumVert).x = PaggX
            Vertex(NumVert).y = PaggY
            Vertex(NumVert).z = 0
        End If
        BaricX = 0
        BaricY = 0
        For I = 1 To NumVert
            J = I + 1
            ' Wrapping J back to 1 makes the last iteration the closing edge from the final vertex
            ' to the first.
            If I = NumVert Then J = 1
            Area = Area + (Vertex(J).x - Vertex(I).x) * (Vertex(J).y + Vertex(I).y) / 2
            Perimetro = Perimetro + System.Math.Sqrt(System.Math.Pow(Vertex(J).x - Vertex(I).x, 2) + System.Math.Pow(Vertex(J).y - Vertex(I).y, 2))
            BaricX = BaricX + (Vertex(I).x)
            BaricY = BaricY + (Vertex(I).y)
        Next I
        ' NumVert is at least 2 here, so these divisions cannot be by zero.
        BaricX = BaricX / NumVert
        BaricY = BaricY / NumVert
        AreaPoligono = System.Math.Abs(Area)
    End Function
    ''' <summary>
    ''' Copies vertices 1 to NumVert into a co3d array with z set to 0, so the results are identical
    ''' to calling AreaPoligono on the same planar points.
    ''' </summary>
    Private Function AreaPoligono2D(ByVal NumVert As Integer, ByVal Vertex() As co2d, Optional ByRef Perimetro As Double = 0, Optional ByVal PaggX As Double = 0, Optional ByVal PaggY As Double = 0, Optional ByRef BaricX As Double = 0, Optional ByRef BaricY As Double = 0) As Double

        Dim I As Short
        Dim Vertex3D() As co3d

        ReDim Vertex3D(NumVert)
        For I = 1 To NumVert
            Vertex3D(I).x = Vertex(I).x
            Vertex3D(I).y = Vertex(I).y
            Vertex3D(I).z = 0
        Next I
        AreaPoligono2D = AreaPoligono(NumVert, Vertex3D, Perimetro, PaggX, PaggY, BaricX, BaricY)
    End Function
    ''' <summary>
    ''' Sums the planar lengths of the open segments 1→2 through (N-1)→N, with no closing edge and z
    ''' ignored. For example, (0,0),(3,4),(3,0) gives 5 + 4 = 9.
    ''' </summary>
    Private Overloads Function LunghezzaSpezzata(ByVal NumVert As Integer, ByVal Vertex() As co3d) As Double

        Dim I As Integer
        Dim Perimetro As Double

        If NumVert < 2 Then
            LunghezzaSpezzata = 0
            Exit Function
        End If
        Perimetro = 0
        For I = 1 To NumVert - 1
            Perimetro = Perimetro + System.Math.Sqrt(System.Math.Pow(Vertex(I + 1).x - Vertex(I).x, 2) + System.Math.Pow(Vertex(I + 1).y - Vertex(I).y, 2))
        Next I
        LunghezzaSpezzata = Perimetro
    End Function

    ''' <summary>
    ''' Takes the min/max bounding box of a zero-based PointF array, which needs at least one
    ''' element. Width and height come from the unrounded float extent, while CInt rounds each value
    ''' independently. For the points (0.4,2) and (3.6,2) this gives X = 0 and Width = CInt(3.2) =
    ''' 3, and the zero height becomes 1.
    ''' </summary>
    Friend Function RettangoloPoli(ByVal ArrayPoint() As PointF) As Rectangle

        Dim I As Integer
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single

        x1 = ArrayPoint(0).X
        x2 = ArrayPoint(0).X
        y1 = ArrayPoint(0).Y
        y2 = ArrayPoint(0).Y

        For I = 1 To ArrayPoint.GetUpperBound(0)
            If ArrayPoint(I).X < x1 Then x1 = ArrayPoint(I).X
            If ArrayPoint(I).X > x2 Then x2 = ArrayPoint(I).X
            If ArrayPoint(I).Y < y1 Then y1 = ArrayPoint(I).Y
            If ArrayPoint(I).Y > y2 Then y2 = ArrayPoint(I).Y
        Next I
        RettangoloPoli.X = CInt(x1)
        RettangoloPoli.Y = CInt(y1)
        RettangoloPoli.Width = CInt(x2 - x1)
        RettangoloPoli.Height = CInt(y2 - y1)
        ' Forcing a zero size to 1 keeps a degenerate box, such as a single point or collinear
        ' points, as a non-empty 1x1 rectangle.
        If RettangoloPoli.Width = 0 Then RettangoloPoli.Width = 1
        If RettangoloPoli.Height = 0 Then RettangoloPoli.Height = 1
    End Function

    ''' <summary>
    ''' Dispatches on Tipo to the entity's own rectangle routine. For any other entity type VertRett
    ''' is left unchanged.
    ''' </summary>
    Friend Shared Sub RettangoloTesto(ByVal EntCad As Disegno, ByRef VertRett() As co2d)

        If EntCad.Tipo = EntityTypeEnum.TextEntityType Then
            CType(EntCad, TextEntity).RettangoloTesto(VertRett)
        ElseIf EntCad.Tipo = EntityTypeEnum.Dimension Then
            CType(EntCad, DimensionEntity).RettangoloTesto(VertRett)
        End If
    End Sub
    ''' <summary>
    ''' Fills VertRett(1) to VertRett(4) clockwise from top-left (top-left, top-right, bottom-right,
    ''' bottom-left), so the caller must supply an array reaching index 4. The result is True only
    ''' when a rectangle was written. It is False for a zero font height, an empty label, a failed
    ''' estrai check or a font size outside the accepted range. The text measured is Punto.Nome.
    ''' </summary>
    Friend Function RettangoloTestoPuntoTopo(ByVal Punto As CubePuntoTopo, ByRef VertRett() As co2d, ByVal On3D As Boolean) As Boolean

        Dim Font3D As Font
        Dim mStringSize As Single
        Dim SizeRett As SizeF
        Dim Seno1 As Double
        Dim Coseno1 As Double
        Dim Seno2 As Double
        Dim Coseno2 As Double

        SizeRett = New SizeF

        If Punto.HFont = 0.0F Then
            RettangoloTestoPuntoTopo = False
            Exit Function
        ElseIf Punto.Etichetta = vbNullString Then
            RettangoloTestoPuntoTopo = False
            Exit Function
        ElseIf AppShared.StringUtils.estrai(vbCrLf, Punto.Etichetta) >= 1 Then

            If Not On3D Then

                ' In the plan view the world-to-screen factor FattScreen converts the font height
                ' to points and converts the measured pixel size back to world units.
                Dim R2S As CubeOfficeAppCore.CalcR2S2D = mCAD2DWindow.R2S2D
                If PtModoRil = False Then

                    ' With CharFact 1 and FattScreen 4, an HFont of 2500 gives a 10-point font,
                    ' and a measured width of 80 pixels becomes 20 world units.
                    mStringSize = Punto.HFont / 1000 * CubeOfficeAppCore.var_global.CharFact * R2S.FattScreen
                    ' Sizes outside 0.1–3000 are rejected before a Font is built, so tiny or huge
                    ' zoom levels report no rectangle instead of measuring.
                    If mStringSize > 0.1 And mStringSize < 3000 Then
                        Font3D = New Font(AppShared.StringUtils.StrEstr(0), mStringSize, FontStyle.Regular)
                        SizeRett = mCAD2DWindow.GBuffers.BufferGraphicPianta.MeasureString(Punto.Nome, Font3D)
                        Font3D.Dispose()
                        ' The box is anchored at the position plus the label offset and extends
                        ' right and downward, because world y grows upward.
                        VertRett(1).x = Punto.Pos.x + Punto.OffsetX
                        VertRett(1).y = Punto.Pos.y + Punto.OffsetY
                        VertRett(2).x = Punto.Pos.x + Punto.OffsetX + SizeRett.Width / R2S.FattScreen
                        VertRett(2).y = Punto.Pos.y + Punto.OffsetY
                        VertRett(3).x = Punto.Pos.x + Punto.OffsetX + SizeRett.Width / R2S.FattScreen
                        VertRett(3).y = Punto.Pos.y + Punto.OffsetY - SizeRett.Height / R2S.FattScreen
                        VertRett(4).x = Punto.Pos.x + Punto.OffsetX
                        VertRett(4).y = Punto.Pos.y + Punto.OffsetY - SizeRett.Height / R2S.FattScreen
                        RettangoloTestoPuntoTopo = True
                    Else
                        RettangoloTestoPuntoTopo = False
                    End If
                Else
                    ' In this mode the label ignores HFont and the offsets, and uses Arial at
                    ' PtDimEtic. It sits a fixed 3 screen pixels right of and below the point,
                    ' which the division by FattScreen turns into world units at any zoom.
                    Font3D = New Font("Arial", +PtDimEtic, FontStyle.Regular)
                    SizeRett = mCAD2DWindow.GBuffers.BufferGraphicPianta.MeasureString(Punto.Nome, Font3D)
                    Font3D.Dispose()
                    VertRett(1).x = Punto.Pos.x + 3 / R2S.FattScreen
                    VertRett(1).y = Punto.Pos.y - 3 / R2S.FattScreen
                    VertRett(2).x = Punto.Pos.x + 3 / R2S.FattScreen + SizeRett.Width / R2S.FattScreen
                    VertRett(2).y = Punto.Pos.y - 3 / R2S.FattScreen
                    VertRett(3).x = Punto.Pos.x + 3 / R2S.FattScreen + SizeRett.Width / R2S.FattScreen
                    VertRett(3).y = Punto.Pos.y - 3 / R2S.FattScreen - SizeRett.Height / R2S.FattScreen
                    VertRett(4).x = Punto.Pos.x + 3 / R2S.FattScreen
                    VertRett(4).y = Punto.Pos.y - 3 / R2S.FattScreen - SizeRett.Height / R2S.FattScreen
                    RettangoloTestoPuntoTopo = True
                End If

            Else

                Dim R2S3D As CubeOfficeAppCore.CalcR2S3D = mCAD3DWindow.R2S3D
                ' The view angles are in gon, so dividing by 200 instead of 180 converts them to
                ' radians: 100 gon is 90 degrees.
                Seno1 = Sin(R2S3D.AngOriz * PI / 200)
                Coseno1 = Cos(R2S3D.AngOriz * PI / 200)
                Seno2 = Sin(R2S3D.AngVert * PI / 200)
                Coseno2 = Cos(R2S3D.AngVert * PI / 200)

                If PtModoRil = False Then

                        ' The font size here is half that of the plan view for the same HFont and
                        ' scale factor.
                        mStringSize = Punto.HFont / 1000 * CubeOfficeAppCore.var_global.CharFact * R2S3D.FattScreen3D / 2
                    If mStringSize > 0.1 And mStringSize < 3000 Then
                        Font3D = New Font(AppShared.StringUtils.StrEstr(0), mStringSize, FontStyle.Regular)
                        SizeRett = mCAD3DWindow.GBuffers.BufferGraphic3D.MeasureString(Punto.Nome, Font3D)
                        Font3D.Dispose()
                        ' Every corner projects the same anchor, taken relative to the view
                        ' origin, and then adds the text size scaled by FattScreen3D. The box
                        ' therefore stays axis-aligned on screen rather than following the 3D
                        ' orientation.
                        VertRett(1).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z)
                        VertRett(1).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z)
                        VertRett(2).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + SizeRett.Width / R2S3D.FattScreen3D
                        VertRett(2).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z)
                        VertRett(3).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + SizeRett.Width / R2S3D.FattScreen3D
                        VertRett(3).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - SizeRett.Height / R2S3D.FattScreen3D
                        VertRett(4).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z)
                        VertRett(4).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x + Punto.OffsetX - R2S3D.OrigineVista3D.x, Punto.Pos.y + Punto.OffsetY - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - SizeRett.Height / R2S3D.FattScreen3D
                        RettangoloTestoPuntoTopo = True
                    Else
                        RettangoloTestoPuntoTopo = False
                    End If
                Else
                    ' This branch measures the text on the plan view's graphics buffer even though
                    ' the corners are projected into the 3D view.
                    Font3D = New Font("Arial", +PtDimEtic, FontStyle.Regular)
                    SizeRett = mCAD2DWindow.GBuffers.BufferGraphicPianta.MeasureString(Punto.Nome, Font3D)
                    Font3D.Dispose()
                    VertRett(1).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + 3 / R2S3D.FattScreen3D
                    VertRett(1).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - 3 / R2S3D.FattScreen3D
                    VertRett(2).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + 3 / R2S3D.FattScreen3D + SizeRett.Width / R2S3D.FattScreen3D
                    VertRett(2).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - 3 / R2S3D.FattScreen3D
                    VertRett(3).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + 3 / R2S3D.FattScreen3D + SizeRett.Width / R2S3D.FattScreen3D
                    VertRett(3).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - 3 / R2S3D.FattScreen3D - SizeRett.Height / R2S3D.FattScreen3D
                    VertRett(4).x = frm_CAD3D.From3Dto2DX(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) + 3 / R2S3D.FattScreen3D
                    VertRett(4).y = frm_CAD3D.From3Dto2DY(R2S3D.DistPtoVis, Seno1, Seno2, Coseno1, Coseno2, Punto.Pos.x - R2S3D.OrigineVista3D.x, Punto.Pos.y - R2S3D.OrigineVista3D.y, Punto.Pos.z - R2S3D.OrigineVista3D.z) - 3 / R2S3D.FattScreen3D - SizeRett.Height / R2S3D.FattScreen3D
                    RettangoloTestoPuntoTopo = True
                End If

            End If

        Else
            RettangoloTestoPuntoTopo = False
        End If
    End Function

    ''' <summary>
    ''' Delegates to CalcGeom for the active window. The buffer is updated and the graphics
    ''' regenerated only when CalcGeom returns a new entity.
    ''' </summary>
    Friend Sub PerimetraPunti()

        Dim NumVert As Integer

        Dim mWinId As CubeOfficeAppCore.AppWindowIDs.ActiveWindowEnum = getActiveWindow()

        Dim NewEntCad As Disegno = Nothing
        Call (New CubeOfficeAppCore.CalcGeom).PerimetraPunti(mWinId, NumVert, NewEntCad)
        If Not IsNothing(NewEntCad) Then
            UpgradeBuffer(NewEntCad)
            Call RigeneraGrafica(False)
        End If
    End Sub

    Friend Sub ImportaFileDat()

            Dim myDoc As CubeDoc.CubeFieldbook = CubeOfficeAppCore.var_global.getActiveDocument().GetFieldbook()

            Dim SurveysCount As Integer = myDoc.GetSurveyCount()

            Dim frmImpFileTesto As New ArchPunti.frmImpFileTesto
        frmImpFileTesto.InputCosa = "pregeo"
        frmImpFileTesto.CartellaLavoroAttuale = CubeOfficeAppCore.var_global.CartellaLavoroAttuale
        ' Any result other than OK closes and disposes the dialog and leaves the fieldbook
        ' untouched.
        If frmImpFileTesto.ShowDialog <> Windows.Forms.DialogResult.OK Then
            frmImpFileTesto.Close()
            frmImpFileTesto.Dispose()
            Exit Sub
        End If

        Dim FileName As String = frmImpFileTesto.FileTesto
        Dim NomeSurvey As String = ""

        ' Scans backwards to the last backslash or colon. For example, "C:\lav\rilievo.dat" sets
        ' the working folder to "C:\lav\" and the survey name to "rilievo.dat", extension
        ' included. With no separator the name stays empty and the folder is not changed.
        For I As Integer = Len(FileName) To 1 Step -1
            If Mid(FileName, I, 1) = "\" Or Mid(FileName, I, 1) = ":" Then
                CubeOfficeAppCore.var_global.CartellaLavoroAttuale = Mid(FileName, 1, I)
                NomeSurvey = Mid(FileName, I + 1)
                Exit For
            End If
        Next

        ' Compares the name case-insensitively against each existing survey title, with surveys
        ' indexed from 1. Answering No sets the global Annulla flag and aborts the import.
        ' Answering Yes renames the existing survey to a unique duplicate name and stops at that
        ' first match.
        For I As Integer = 1 To myDoc.GetSurveyCount()
            Dim smy As CubeDoc.CubeSurvey = myDoc.SurveyByIndex(I)
            If String.Compare(smy.Titolo, NomeSurvey, True) = 0 Then
                Dim Risp As DialogResult = MessageBox.Show(String.Format(CubeOfficeAppCore.MsgLoaderImp.GetMsg(2651), smy.Titolo), CubeOfficeAppCore.MsgLoaderImp.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If Risp = System.Windows.Forms.DialogResult.No Then
                    CubeOfficeAppCore.var_global.Annulla = True
                    frmImpFileTesto.Close()
                    frmImpFileTesto.Dispose()
                    Exit Sub
                Else
                    smy.Titolo = myDoc.FindUniqueSurveyDuplicateName(smy.Titolo)
                    Exit For
                End If
            End If
        Next

        ' The dialog is disposed before the import, so only FileName, read earlier, is carried
        ' forward from it.
        frmImpFileTesto.Close()
        frmImpFileTesto.Dispose()

        Dim ProgettoModificato As Boolean = False

        Dim RigeneraLibretto As Boolean = False
        Dim RigeneraProgetto As Boolean = False
        ' The importer reports through the two ByRef flags which views need refreshing. If it
        ' returns False, nothing is reloaded or redrawn.
        If CubeOfficeAppCore.PregeoDATImporter.ImportaFileDat(FileName, RigeneraLibretto, RigeneraProgetto) Then
            If RigeneraLibretto Then
                RicercaLibrettoMisure(False)
            End If

            ' A project change regenerates the graphics, rebuilds the layer list and updates
            ' project management, in that order.
            If RigeneraProgetto Then
                Call RigeneraGrafica(False)
                PopolaListaLayer()
                AggiornaAutoGestioneProgetto()
            End If

        End If

    End Sub

#End Region

End Class
