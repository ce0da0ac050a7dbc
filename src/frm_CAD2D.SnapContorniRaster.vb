' Hit-testing, highlighting and snap feedback for the 2D plan view: it finds which contour or
' raster image lies under a screen cursor position, outlines the one found, draws snap-point
' markers, and forces a line's second point onto an orthogonal or polar direction. The hit tests
' take pixel coordinates and return 1-based indices into the active document's contour and raster
' collections, which the highlight routines then take as input. Contour hit-testing reports
' "nothing found" as 0, raster hit-testing as -1. Every screen/real conversion goes through R2S2D,
' so all results depend on the current pan and zoom. Drawing goes to GBuffers.BufferGraphicPianta
' unless another buffer is passed, while polar guides always go to GBuffers.BufferGraphicTemp.
Option Strict Off
Option Explicit On

Imports ArchPunti
Imports ArchPunti.CaratteristichePuntiGPS
Imports ArchPunti.ConversioneCoordinateAPP
Imports CubeCustomComponents
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.ThpCAD
Imports RefSystemDatum
Imports System.Drawing
Imports System.Windows.Forms
Imports AppShared.MsgLoader
Imports AppShared.GlobalColorTable
Imports AppShared

Partial Public Class frm_CAD2D
    Inherits System.Windows.Forms.Form

#Region "Funzioni Per Ricerca GraficaSolidi"

    ''' <summary>
    ''' Draws the marker for snap types 1 to 14, centred on a real-world point converted to screen
    ''' pixels, with a grey caption from GetMsg. The caption sits dimsimbSnap pixels to the right
    ''' and 1.5 × dimsimbSnap pixels above the centre. Any other TipoSnap draws nothing, but the pen
    ''' and font are still disposed.
    ''' </summary>
    Friend Sub DisegnaSimboloSnap(ByVal TipoSnap As Short, ByVal CurPosX As Double, ByVal CurPosY As Double, Optional ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics = Nothing)
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphicPianta
        Dim rpenna As Pen
        ' Pen and font are created on every call and disposed at the end of the method, so nothing
        ' outlives the call.
        Dim fontSnap As New Font("Arial", 9.0!)
        rpenna = New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(40))
        rpenna.Width = 2
        rpenna.DashStyle = Drawing2D.DashStyle.Solid
        Dim dimsimbSnap As Single = rito.DimSimbOsnap
        Select Case TipoSnap
            Case 1
                ' Square of side dimsimbSnap centred on the point. With dimsimbSnap = 10 and the
                ' point at screen (100,50), the square's corner is (95,45), it is 10×10, and the
                ' caption starts at (110,35).
                BufferGr.DrawRectangle(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, dimsimbSnap, dimsimbSnap)
                BufferGr.DrawString(GetMsg(1870), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 2
                ' Circle of diameter dimsimbSnap with a full-width cross through its centre.
                BufferGr.DrawEllipse(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, dimsimbSnap, dimsimbSnap)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(476), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 3
                ' Triangle: apex at the centre X, half a symbol above the centre, with its base
                ' half a symbol below.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(477), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 4
                ' Plain circle. Case 14 draws the same shape; only the caption text differs.
                BufferGr.DrawEllipse(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, dimsimbSnap, dimsimbSnap)
                BufferGr.DrawString(GetMsg(478), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 5
                ' Diamond whose half-diagonal is dimsimbSnap / 1.5, rounded to a whole pixel by
                ' Convert.ToInt16. With dimsimbSnap = 10 that is 6.67, rounded to 7.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.5))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.5))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.5), R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawString(GetMsg(479), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 6
                ' Diagonal X filling the symbol square.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(480), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 7
                ' Half-size dimsimbSnap / 1.8 rounded to a whole pixel (10 gives 5.56, rounded to
                ' 6). The two diagonals plus top and bottom edges form an hourglass.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.8))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.8))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) - Convert.ToInt16(dimsimbSnap / 1.8))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenX(CurPosX) + Convert.ToInt16(dimsimbSnap / 1.8), R2S2D.RealToScreenY(CurPosY) + Convert.ToInt16(dimsimbSnap / 1.8))
                BufferGr.DrawString(GetMsg(481), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 8
                ' Left and bottom edges of the symbol square, plus an inner corner from the left
                ' midpoint to the centre and down to the bottom edge.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(482), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 9
                ' The chord's endpoints lie dimsimbSnap/√2 from the centre, which is farther than
                ' the circle's radius of dimsimbSnap/2, so the line pokes outside the circle.
                BufferGr.DrawEllipse(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, dimsimbSnap, dimsimbSnap)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 1.4142135623731!, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 1.4142135623731!, R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawString(GetMsg(483), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 10
                ' Two parallel slanted strokes, each rising dimsimbSnap/2 over a width of
                ' dimsimbSnap.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(484), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 11
                ' Two pieces of the same diagonal, with a gap from the centre out to
                ' dimsimbSnap/3.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 3, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 3, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(485), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 12
                ' Same corner figure as case 8, plus a diagonal from the centre to the upper-right
                ' corner.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(486), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 13
                ' Crosshair whose arms stop dimsimbSnap/6 short of the centre, leaving the exact
                ' point uncovered.
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 6, R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 6, R2S2D.RealToScreenY(CurPosY), R2S2D.RealToScreenX(CurPosX) + dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY))
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 6)
                BufferGr.DrawLine(rpenna, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 6, R2S2D.RealToScreenX(CurPosX), R2S2D.RealToScreenY(CurPosY) + dimsimbSnap / 2)
                BufferGr.DrawString(GetMsg(487), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
            Case 14
                BufferGr.DrawEllipse(rpenna, R2S2D.RealToScreenX(CurPosX) - dimsimbSnap / 2, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap / 2, dimsimbSnap, dimsimbSnap)
                BufferGr.DrawString(GetMsg(488), fontSnap, Brushes.Gray, R2S2D.RealToScreenX(CurPosX) + dimsimbSnap, R2S2D.RealToScreenY(CurPosY) - dimsimbSnap * 1.5)
        End Select
        rpenna.Dispose()
        fontSnap.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the contour segment under the cursor by testing each segment against the two diagonals
    ''' of a square pick box centred on (cdsx, cdsy). On a hit, Snap_i receives the contour index
    ''' and Snap_Sub_i the index of the segment's first vertex; both stay 0 when nothing is hit.
    ''' </summary>
    Public Sub SelezionaContorno(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer)
        Dim ActDoc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim Layers As CubeDoc.CubeLayers = ActDoc.GetLayers
        Dim EntContorni As CubeDoc.CubeContorni = ActDoc.GetContorni
        Dim x11, y11, x22, y22 As Single
        Dim mpx, mpy As Double
        Dim vetPt(3) As co3d
        Dim Dim_sa As Short
        Dim nEnt As Integer
        Dim sh As Integer

        ' Outputs are reset first, so every early exit reports "no hit".
        Snap_i = 0
        Snap_Sub_i = 0
        Dim_sa = Me.rito.dim_sa


        ' (2·Dim_sa − 1) / FattScreen is the pick box width in real units. If it is too narrow,
        ' the pixel aperture grows: e.g. dim_sa = 5 and FattScreen = 200000 give 9/200000 < 0.006,
        ' so the aperture becomes 40. Then 79/200000 < 0.0006, so it becomes 320, giving
        ' 639/200000 ≈ 0.0032, which passes.
        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.006 Then Dim_sa = rito.dim_sa * 8
        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.0006 Then Dim_sa = rito.dim_sa * 64
        ' Even after the ×64 enlargement the box is still under 0.0005 real units wide, so the
        ' search is abandoned.
        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.0005 Then
            Snap_i = 0 : Snap_Sub_i = 0
            Exit Sub
        End If

        nEnt = EntContorni.GetCount

        ' The corners are stored in order around the square, so 0–2 and 1–3 are its two diagonals.
        ' Screen Y is added for the lower corners because ScreenToRealY is applied afterwards.
        vetPt(0).x = R2S2D.ScreenToRealX(cdsx - Dim_sa)
        vetPt(0).y = R2S2D.ScreenToRealY(cdsy + Dim_sa)

        vetPt(1).x = R2S2D.ScreenToRealX(cdsx + Dim_sa)
        vetPt(1).y = R2S2D.ScreenToRealY(cdsy + Dim_sa)

        vetPt(2).x = R2S2D.ScreenToRealX(cdsx + Dim_sa)
        vetPt(2).y = R2S2D.ScreenToRealY(cdsy - Dim_sa)

        vetPt(3).x = R2S2D.ScreenToRealX(cdsx - Dim_sa)
        vetPt(3).y = R2S2D.ScreenToRealY(cdsy - Dim_sa)


        ' Scanning runs from the last contour down to the first, so a later contour wins where
        ' contours overlap.
        For sh = nEnt To 1 Step -1
            Dim ent As CubeDoc.Contorno = EntContorni.ContornoByIndex(sh)

            If ent.Tipo <> ContornoTypeEnum.CNT_UNDEF Then
                Dim lay As Layer = Layers.LayerByIndex(ent.layer)
                ' Only contours on visible, unlocked layers can be picked.
                If lay.Visibile = True And lay.Bloccato = False Then
                    If IsNothing(ent.vertex) Then Continue For
                    ' Vertices are 1-based up to NumV, and segment strk joins vertex strk to
                    ' strk+1. A contour with fewer than two vertices runs no iterations.
                    For strk As Short = 1 To ent.NumV - 1
                        x11 = R2S2D.RealToScreenX(ent.vertex(strk).x)
                        y11 = R2S2D.RealToScreenY(ent.vertex(strk).y)
                        x22 = R2S2D.RealToScreenX(ent.vertex(strk + 1).x)
                        y22 = R2S2D.RealToScreenY(ent.vertex(strk + 1).y)

                        ' The screen-space endpoints serve only this check. Segments that
                        ' rito.OutOfScreen rejects are not tested.
                        If Me.rito.OutOfScreen(x11, y11, x22, y22, False) Then Continue For

                        ' A segment counts as hit if it crosses either diagonal of the pick box.
                        ' The second diagonal is tried only when the first misses.
                        If Not real_intersection(ent.vertex(strk + 1).x, ent.vertex(strk + 1).y, _
                                    ent.vertex(strk).x, ent.vertex(strk).y, _
                                    vetPt(0).x, vetPt(0).y, _
                                    vetPt(2).x, vetPt(2).y, _
                                    mpx, mpy) Then

                            If real_intersection(ent.vertex(strk + 1).x, ent.vertex(strk + 1).y, _
                                       ent.vertex(strk).x, ent.vertex(strk).y, _
                                       vetPt(1).x, vetPt(1).y, _
                                       vetPt(3).x, vetPt(3).y, _
                                       mpx, mpy) Then
                                ' Exit For leaves only the segment loop; the check after the loop
                                ' then stops the contour scan.
                                Snap_Sub_i = strk
                                Snap_i = sh
                                Exit For

                            End If
                        Else
                            Snap_Sub_i = strk
                            Snap_i = sh
                            Exit For

                        End If
                    Next strk
                    If Snap_i > 0 Then Exit For
                End If
            End If
        Next sh
    End Sub
    ''' <summary>
    ''' Outlines contour Snap_i, normally an index from SelezionaContorno, as a dotted polyline 3
    ''' pixels wide in the drawing surface's background colour. DrawLines does not join the last
    ''' vertex back to the first.
    ''' </summary>
    Public Sub EvidenziaContorno2D(ByVal Snap_i As Integer, Optional ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics = Nothing)
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphicPianta
        Dim contorno As CubeDoc.Contorno = CubeOfficeAppCore.var_global.getActiveDocument.GetContorni.ContornoByIndex(Snap_i)

        Dim cPenna As Pen = New Pen(Me.PicCADPianta.BackColor)
        cPenna.Width = 3
        cPenna.DashStyle = Drawing2D.DashStyle.Dot
        ' Contours with Tipo ≤ 0 or without vertices draw nothing, but the pen is still disposed.
        If contorno.Tipo > 0 And Not IsNothing(contorno.vertex) Then
            ' The contour's 1-based vertices are copied into a 0-based array of NumV integer
            ' screen points.
            Dim punti(contorno.NumV - 1) As Point
            For j As Integer = 1 To contorno.NumV
                punti(j - 1).X = R2S2D.RealToScreenX(contorno.vertex(j).x)
                punti(j - 1).Y = R2S2D.RealToScreenY(contorno.vertex(j).y)
            Next
            BufferGr.DrawLines(cPenna, punti)
        End If
        cPenna.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first raster on a visible layer whose screen rectangle
    ''' contains the cursor, or -1. The zoom-dependent aperture check matches SelezionaContorno's
    ''' and returns -1 at the same extreme zoom levels.
    ''' </summary>
    Friend Function IndiceImmagine(ByVal cdsx As Single, ByVal cdsy As Single) As Short
        Dim ActDoc As CubeDoc.CubeDocument = CubeOfficeAppCore.var_global.getActiveDocument
        Dim Layers As CubeDoc.CubeLayers = ActDoc.GetLayers
        Dim EntRasters As CubeDoc.CubeEntRaster = ActDoc.GetEntRaster
        Dim Dim_sa As Short
        Dim x1, x2, y12, y22, nEnt As Integer
        Dim sh As Short
        Dim ent As RasterImage

        Dim_sa = Me.rito.dim_sa
        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.006 Then _
           Dim_sa = rito.dim_sa * 8

        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.0006 Then _
               Dim_sa = rito.dim_sa * 64

        If ((Dim_sa * 2 - 1) / R2S2D.FattScreen) < 0.0005 Then
            Return -1
        End If

        nEnt = EntRasters.GetCount
        ' Unlike the contour search this runs forward, so the lowest-indexed raster wins. Rasters
        ' with layer ≤ 0 are skipped.
        For sh = 1 To nEnt
            ent = EntRasters.EntRasterByIndex(sh)
            If ent.Layer > 0 AndAlso Layers.LayerByIndex(ent.Layer).Visibile Then
                ' Any exception while computing a raster's extent, such as a missing bitmap, skips
                ' that raster silently.
                Try
                    ' Origine is the lower-left corner in real units, and the extent is pixel size
                    ' times the scale factor: a 100×50 bitmap at 0.1 per pixel covers 10 × 5
                    ' units.
                    x1 = R2S2D.RealToScreenX(ent.Origine.x)
                    y12 = R2S2D.RealToScreenY(ent.Origine.y)
                    x2 = R2S2D.RealToScreenX(ent.Origine.x + ent.Bmp.Width * ent.FattScalaX)
                    y22 = R2S2D.RealToScreenY(ent.Origine.y + ent.Bmp.Height * ent.FattScalaY)
                    ' Screen Y runs opposite to real Y, so the cursor must be at or above the
                    ' bottom edge (cdsy ≤ y12) and at or below the top edge (cdsy ≥ y22).
                    If cdsx >= x1 And cdsx <= x2 And cdsy <= y12 And cdsy >= y22 Then
                        Return sh
                    End If
                Catch ex As Exception
                End Try
            End If
        Next sh

        Return -1
    End Function


    ''' <summary>
    ''' Outlines raster idImg, normally an index from IndiceImmagine, with the same dotted
    ''' background-colour pen as EvidenziaContorno2D. idImg must be a valid index, not -1.
    ''' </summary>
    Friend Sub EvidenziaRaster(ByVal idImg As Short, Optional ByVal BufferGr As CubeOfficeAppCore.ExtendedGraphics = Nothing)
        If IsNothing(BufferGr) Then BufferGr = GBuffers.BufferGraphicPianta
        Dim ent As RasterImage = CubeOfficeAppCore.var_global.getActiveDocument.GetEntRaster.EntRasterByIndex(idImg)
        Dim cPenna As Pen = New Pen(Me.PicCADPianta.BackColor)
        cPenna.Width = 3
        cPenna.DashStyle = Drawing2D.DashStyle.Dot
        Dim rettangolo As Rectangle
        rettangolo.X = R2S2D.RealToScreenX(ent.Origine.x)
        ' The rectangle's top-left corner is the real top edge, Origine.y plus the scaled height,
        ' because screen Y grows downward.
        rettangolo.Y = R2S2D.RealToScreenY(ent.Origine.y + ent.Bmp.Height * ent.FattScalaY)
        ' Real extent times FattScreen gives pixels: 10 units at FattScreen 20 gives a width of
        ' 200.
        rettangolo.Width = (ent.Bmp.Width * ent.FattScalaX) * R2S2D.FattScreen
        rettangolo.Height = (ent.Bmp.Height * ent.FattScalaY) * R2S2D.FattScreen
        BufferGr.DrawRectangle(cPenna, rettangolo)
        cPenna.Dispose()
    End Sub
    ''' <summary>
    ''' Adjusts the ByRef second point (xlin2, ylin2, zlin2) of a line starting at (xlin1, ylin1,
    ''' zlin1) to honour ortho mode or, failing that, polar tracking. Ortho takes precedence over
    ''' polar.
    ''' </summary>
    Public Sub ControlloDirezione(ByVal xlin1 As Double, ByVal ylin1 As Double, ByVal zlin1 As Double, ByRef xlin2 As Double, ByRef ylin2 As Double, ByRef zlin2 As Double, Optional ByVal flag As Integer = 0)
        Dim ang, rang, xlin21r, ylin21r, xlin22r, ylin22r, angscal, dl, dt, mis As Double
        Dim rots As Double = rito.RotazAssi

        ' Both points are rotated into the frame of rito.RotazAssi, and the smaller component of
        ' their difference is zeroed. With no rotation, (0,0)→(3,5) gives |3| ≤ |5|, so the end
        ' becomes (0,5); a tie keeps the vertical direction.
        If rito.Ortho Then
            xlin21r = xlin1 * Math.Cos(rots) + ylin1 * Math.Sin(rots)
            ylin21r = -xlin1 * Math.Sin(rots) + ylin1 * Math.Cos(rots)
            xlin22r = xlin2 * Math.Cos(rots) + ylin2 * Math.Sin(rots)
            ylin22r = -xlin2 * Math.Sin(rots) + ylin2 * Math.Cos(rots)

            dl = xlin22r - xlin21r
            dt = ylin22r - ylin21r

            If Math.Abs(dl) <= Math.Abs(dt) Then xlin22r = xlin21r Else ylin22r = ylin21r

            ' Rotating by −rots returns the snapped point to world axes. Z is copied from the
            ' start point, so ortho lines are always flat.
            xlin2 = xlin22r * Math.Cos(-rots) + ylin22r * Math.Sin(-rots)
            ylin2 = -xlin22r * Math.Sin(-rots) + ylin22r * Math.Cos(-rots)
            zlin2 = zlin1

        ElseIf flag <> 1 AndAlso rito.PuntPolare Then

            dl = xlin2 - xlin1
            dt = ylin2 - ylin1

            mis = Math.Sqrt((dl * dl) + (dt * dt))

            ' The angle follows the convention of the lines below: x uses Sin and y uses Cos, so
            ' angle 0 points along +Y.
            Azimut(dl, dt, ang)

            angscal = rito.PassoPuntPolare
            ' Multiples of PassoPuntPolare from 0 to 2π are tried, each with a tolerance of
            ' ±0.0471 rad. With a step of π/4 (0.785) and ang = 0.80, the direction snaps to 0.785
            ' while the distance mis is kept. Only the first matching multiple is used.
            For rang = 0 To Math.PI * 2 Step angscal
                If ang > rang - 0.04712389037013054 And ang < rang + 0.04712389037013054 Then
                    ang = rang
                    xlin2 = xlin1 + mis * Math.Sin(ang)
                    ylin2 = ylin1 + mis * Math.Cos(ang)
                    ' Feedback goes to the temporary buffer: a dotted guide from the snapped point
                    ' onward along the direction, vwpFinY pixels long (vwpFinY / FattScreen real
                    ' units), plus a 16-pixel X at the point.
                    Dim penna As Pen = New Pen(Brushes.Gray)
                    penna.Width = 1
                    penna.DashStyle = Drawing2D.DashStyle.Dot
                    GBuffers.BufferGraphicTemp.DrawLine(penna, R2S2D.RealToScreenX(xlin2), R2S2D.RealToScreenY(ylin2), R2S2D.RealToScreenX(xlin2 + R2S2D.vwpFinY / R2S2D.FattScreen * Math.Sin(ang)), R2S2D.RealToScreenY(ylin2 + R2S2D.vwpFinY / R2S2D.FattScreen * Math.Cos(ang)))
                    penna.DashStyle = Drawing2D.DashStyle.Solid
                    GBuffers.BufferGraphicTemp.DrawLine(penna, R2S2D.RealToScreenX(xlin2) - 8, R2S2D.RealToScreenY(ylin2) - 8, R2S2D.RealToScreenX(xlin2) + 8, R2S2D.RealToScreenY(ylin2) + 8)
                    GBuffers.BufferGraphicTemp.DrawLine(penna, R2S2D.RealToScreenX(xlin2) - 8, R2S2D.RealToScreenY(ylin2) + 8, R2S2D.RealToScreenX(xlin2) + 8, R2S2D.RealToScreenY(ylin2) - 8)
                    penna.Dispose()
                    ' Returning here skips the remaining angles. If no multiple matches, the
                    ' second point is left unchanged.
                    Exit Sub
                End If
            Next rang
        End If

    End Sub

#End Region

End Class
