' Draws a hint box of text next to the mouse cursor on the temporary buffer of whichever CAD view
' (2D or 3D) is active, optionally adds an image on the left edge joined to the box by a line,
' then copies that buffer to the screen. The ContIntelliList counter links drawing and timer:
' PosizionaFormIntelliList sets it to 10, which makes TimerIntelliList_Tick return at once, while
' any other value is stepped up each tick until it reaches 3, and from then on each tick calls
' IntelliListCAD2D or IntelliListCAD3D when the matching picture box has focus.
' AggiornaLavoriRecenti keeps the fifteen LavRec settings with the open file in LavRec1.
Imports System.IO
Imports System.Drawing.Printing
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.AppWindowIDs
Imports AppShared.CubeMath
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    ''' <summary>
    ''' pto is the cursor in client coordinates of the active picture box, and FinX/FinY are the
    ''' view limits used to flip the box left or up. If neither CAD window is active, nothing is
    ''' drawn and ContIntelliList is left unchanged.
    ''' </summary>
    Private Sub PosizionaFormIntelliList(ByVal StriList As String, Optional ByVal FileImg As String = "")
        Dim pto As Point
        Dim ptoBmp As Point
        Dim FinX As Integer
        Dim FinY As Integer
        Dim ptoLienaImg As Point
        Dim rectImgOutput As Rectangle
        Dim OGGGraphicTemp As ExtendedGraphics

        ' The window kind is read once and reused at the end, so the control the buffer is copied
        ' to is the one whose buffer was drawn on.
        Dim WtActiveWindow As ActiveWindowEnum = getActiveWindow()
        If WtActiveWindow = ActiveWindowEnum.IsFormCAD2D Then
            pto = mCAD2DWindow.PicCADPianta.PointToClient(System.Windows.Forms.Cursor.Position)
            OGGGraphicTemp = mCAD2DWindow.GBuffers.BufferGraphicTemp
            FinX = mCAD2DWindow.R2S2D.vwpFinX
            FinY = mCAD2DWindow.R2S2D.vwpFinY
        ElseIf WtActiveWindow = ActiveWindowEnum.IsFormCAD3D Then
            pto = mCAD3DWindow.PicCAD3D.PointToClient(System.Windows.Forms.Cursor.Position)
            OGGGraphicTemp = mCAD3DWindow.GBuffers.BufferGraphicTemp
            FinX = mCAD3DWindow.R2S3D.FinX3D
            FinY = mCAD3DWindow.R2S3D.FinY3D
        Else
            Exit Sub
        End If
        ' The font, both brushes and the pen are disposed both on the image-error exit and at the
        ' normal end.
        Dim drawFont As New Font("Verdana", 9, FontStyle.Regular)
        ' Create Drawing objects
        Dim drawBrush As New SolidBrush(System.Drawing.Color.FromArgb(255, 200, 200, 255))
        Dim drawBrush_black As New SolidBrush(System.Drawing.Color.FromArgb(192, 128, 128, 128))
        Dim stringSize As SizeF
        Dim linepen As New System.Drawing.Pen(Brushes.DarkBlue)
        linepen.Width = 1

        stringSize = OGGGraphicTemp.MeasureString(StriList, drawFont)
        ' The 10 extra pixels of width leave a margin, because the text is drawn 3 px inside the
        ' box's left edge.
        stringSize.Width = stringSize.Width + 10

        ' The box normally sits 10 px right of and below the cursor; if it would pass FinX it goes
        ' to the left, and if it would pass FinY it goes above. Example: pto.X=900, width 150,
        ' FinX=1000 gives 900+10+150=1060>1000, so x=900-150-10=740 and the box ends 10 px left of
        ' the cursor.
        If pto.X + 10 + stringSize.Width > FinX Then
            If pto.Y + 10 + stringSize.Height > FinY Then
                'disegna background rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush_black, pto.X - stringSize.Width - 10 + 5, pto.Y - stringSize.Height - 10 + 5, stringSize.Width, stringSize.Height)
                'disegna rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X - stringSize.Width - 10, pto.Y - stringSize.Height - 10, stringSize.Width, stringSize.Height)
                ' From here on, drawBrush paints a lighter band 37 px high over the top of the
                ' box. The brush is created anew on each call, so this colour change does not
                ' carry over to the next call.
                drawBrush.Color = System.Drawing.Color.FromArgb(255, 230, 230, 255)
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X - stringSize.Width - 10, pto.Y - stringSize.Height - 10, stringSize.Width, 37)
                'disegna linea
                OGGGraphicTemp.DrawRectangle(linepen, pto.X - stringSize.Width - 10, pto.Y - stringSize.Height - 10, stringSize.Width, stringSize.Height)
                ' This second outline frames the 37 px top band. If the text is shorter than 37
                ' px, the band reaches below the main box.
                OGGGraphicTemp.DrawRectangle(linepen, pto.X - stringSize.Width - 10, pto.Y - stringSize.Height - 10, stringSize.Width, 37)
                ' The text starts 3 px right of and 1 px below the box corner, so it stays inside
                ' the border.
                OGGGraphicTemp.DrawString(StriList, drawFont, Brushes.Black, pto.X - stringSize.Width - 7, pto.Y - stringSize.Height - 9)
                ' ptoBmp keeps the box's top-left corner, which is where the line to the image
                ' will end.
                ptoBmp.X = pto.X - stringSize.Width - 10
                ptoBmp.Y = pto.Y - stringSize.Height - 10
            Else
                'disegna background rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush_black, pto.X - stringSize.Width - 10 + 5, pto.Y + 10 + 5, stringSize.Width, stringSize.Height)
                'disegna rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X - stringSize.Width - 10, pto.Y + 10, stringSize.Width, stringSize.Height)
                drawBrush.Color = System.Drawing.Color.FromArgb(255, 230, 230, 255)
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X - stringSize.Width - 10, pto.Y + 10, stringSize.Width, 37)
                'disegna linea
                OGGGraphicTemp.DrawRectangle(linepen, pto.X - stringSize.Width - 10, pto.Y + 10, stringSize.Width, stringSize.Height)
                OGGGraphicTemp.DrawRectangle(linepen, pto.X - stringSize.Width - 10, pto.Y + 10, stringSize.Width, 37)
                OGGGraphicTemp.DrawString(StriList, drawFont, Brushes.Black, pto.X - stringSize.Width - 7, pto.Y + 11)
                ptoBmp.X = pto.X - stringSize.Width - 10
                ptoBmp.Y = pto.Y + 10
            End If
        Else
            ' This is the same vertical test as in the left-side branch, with the box kept to the
            ' right of the cursor.
            If pto.Y + 10 + stringSize.Height > FinY Then
                'disegna background rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush_black, pto.X + 10 + 5, pto.Y - stringSize.Height - 10 + 5, stringSize.Width, stringSize.Height)
                'disegna rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X + 10, pto.Y - stringSize.Height - 10, stringSize.Width, stringSize.Height)
                drawBrush.Color = System.Drawing.Color.FromArgb(255, 230, 230, 255)
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X + 10, pto.Y - stringSize.Height - 10, stringSize.Width, 37)
                'disegna linea
                OGGGraphicTemp.DrawRectangle(linepen, pto.X + 10, pto.Y - stringSize.Height - 10, stringSize.Width, stringSize.Height)
                OGGGraphicTemp.DrawRectangle(linepen, pto.X + 10, pto.Y - stringSize.Height - 10, stringSize.Width, 37)
                OGGGraphicTemp.DrawString(StriList, drawFont, Brushes.Black, pto.X + 13, pto.Y - stringSize.Height - 9)
                ptoBmp.X = pto.X + 10
                ptoBmp.Y = pto.Y - stringSize.Height - 10
            Else
                'disegna background rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush_black, pto.X + 10 + 5, pto.Y + 10 + 5, stringSize.Width, stringSize.Height)
                'disegna rettangolo
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X + 10, pto.Y + 10, stringSize.Width, stringSize.Height)
                drawBrush.Color = System.Drawing.Color.FromArgb(255, 230, 230, 255)
                OGGGraphicTemp.FillRectangle(drawBrush, pto.X + 10, pto.Y + 10, stringSize.Width, 37)
                'disegna linea
                OGGGraphicTemp.DrawRectangle(linepen, pto.X + 10, pto.Y + 10, stringSize.Width, stringSize.Height)
                OGGGraphicTemp.DrawRectangle(linepen, pto.X + 10, pto.Y + 10, stringSize.Width, 37)
                OGGGraphicTemp.DrawString(StriList, drawFont, Brushes.Black, pto.X + 13, pto.Y + 11)
                ptoBmp.X = pto.X + 10
                ptoBmp.Y = pto.Y + 10
            End If
        End If

        'disegna l'immagine se c'è
        If FileImg <> "" Then
            ' A path that does not exist skips the image quietly, and the box is still shown.
            If File.Exists(FileImg) = True Then

                Dim bmGraph As Bitmap = Nothing
                Dim rectBmSource As Rectangle

                Try
                    ' The bitmap is disposed either after the line is drawn or in the Catch block.
                    bmGraph = New Bitmap(FileImg)
                    rectBmSource.X = 0
                    rectBmSource.Y = 0
                    rectBmSource.Width = bmGraph.Width
                    rectBmSource.Height = bmGraph.Height
                    ' If the cursor is in the upper half, the image goes to the top-left corner;
                    ' otherwise it goes to the bottom-left (y = FinY-200). The height is always
                    ' 200 and the width keeps the aspect ratio. Example: a 400x300 bitmap gives
                    ' 200*400/300 = 266.67, which becomes 267 when stored in the Integer field.
                    If pto.Y <= FinY / 2 Then
                        rectImgOutput.X = 0
                        rectImgOutput.Y = 0
                        rectImgOutput.Height = 200
                        rectImgOutput.Width = 200 * bmGraph.Width / bmGraph.Height
                        OGGGraphicTemp.DrawImage(bmGraph, rectImgOutput, rectBmSource, GraphicsUnit.Pixel)
                        'coordinate per linea da img a tooltip
                        ptoLienaImg.X = 200 * bmGraph.Width / bmGraph.Height
                        ptoLienaImg.Y = 200
                    Else
                        rectImgOutput.X = 0
                        rectImgOutput.Y = FinY - 200
                        rectImgOutput.Height = 200
                        rectImgOutput.Width = 200 * bmGraph.Width / bmGraph.Height
                        OGGGraphicTemp.DrawImage(bmGraph, rectImgOutput, rectBmSource, GraphicsUnit.Pixel)
                        'coordinate per linea da img a tooltip
                        ptoLienaImg.X = 200 * bmGraph.Width / bmGraph.Height
                        ' Here the point is the image's top-right corner, which again faces the
                        ' middle of the view.
                        ptoLienaImg.Y = FinY - 200
                    End If
                Catch ex As Exception
                    ' When the image fails to load, the method shows the message and returns
                    ' early, so the buffer is not copied to the screen and ContIntelliList is not
                    ' set to 10.
                    MessageBox.Show(MsgLoaderImp.GetMsg(1991) & vbCrLf & ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    If bmGraph IsNot Nothing Then bmGraph.Dispose()
                    drawBrush.Dispose()
                    drawFont.Dispose()
                    linepen.Dispose()
                    drawBrush_black.Dispose()
                    Exit Sub
                End Try

                'disengegna linea da tooltip a img
                OGGGraphicTemp.DrawLine(linepen, ptoBmp, ptoLienaImg)
                ' The line is drawn before the bitmap is released, because ptoLienaImg depends on
                ' the bitmap's size.
                bmGraph.Dispose()

            End If
        End If

        ' Memory clean
        drawBrush.Dispose()
        drawFont.Dispose()
        linepen.Dispose()
        drawBrush_black.Dispose()

        ' The whole temporary buffer is drawn at 0,0 straight onto the control through a Graphics
        ' created here, without waiting for a Paint event.
        If WtActiveWindow = ActiveWindowEnum.IsFormCAD2D Then
            'disegna immagine
            If mCAD2DWindow.GBuffers.BufferBitmapTemp IsNot Nothing Then
                Using gSchermo As Graphics = mCAD2DWindow.PicCADPianta.CreateGraphics()
                    gSchermo.DrawImage(mCAD2DWindow.GBuffers.BufferBitmapTemp, 0, 0)
                End Using
            End If
        ElseIf WtActiveWindow = ActiveWindowEnum.IsFormCAD3D Then
            'disegna immagine
            If mCAD3DWindow.GBuffers.BufferBitmapTemp IsNot Nothing Then
                Using gSchermo As Graphics = mCAD3DWindow.PicCAD3D.CreateGraphics()
                    gSchermo.DrawImage(mCAD3DWindow.GBuffers.BufferBitmapTemp, 0, 0)
                End Using
            End If
        End If
        ' A value of 10 makes TimerIntelliList_Tick return at once, so no new list is computed
        ' until other code changes the counter.
        ContIntelliList = 10
    End Sub

    ''' <summary>
    ''' This handler is a countdown before the list appears. Starting from 0, ticks 1 and 2 only
    ''' raise the counter, and tick 3 first calls the IntelliList routine. After that the counter
    ''' stays at 3, so every later tick calls the routine again until PosizionaFormIntelliList sets
    ''' the counter to 10.
    ''' </summary>
    Private Sub TimerIntelliList_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerIntelliList.Tick

        ' While the active document is loading, the counter does not advance.
        If var_global.getActiveDocument().IsLoading() Then Exit Sub

        If ContIntelliList = 10 Then
            Exit Sub
        End If

        ContIntelliList = ContIntelliList + 1
        If ContIntelliList >= 3 Then
            ' The counter is clamped here so that it stops growing while the list keeps being
            ' recomputed.
            ContIntelliList = 3
            Dim WtActiveWindow As ActiveWindowEnum = getActiveWindow()

            If WtActiveWindow = ActiveWindowEnum.IsFormCAD2D Then
                ' The window reference is checked because getActiveWindow alone does not show that
                ' the form field is set.
                If Not IsNothing(mCAD2DWindow) Then
                    If mCAD2DWindow.PicCADPianta.Focused = True Then
                        IntelliListCAD2D()
                    End If
                End If
            ElseIf WtActiveWindow = ActiveWindowEnum.IsFormCAD3D Then
                If Not IsNothing(mCAD3DWindow) Then
                    If mCAD3DWindow.PicCAD3D.Focused = True Then
                        ' In 3D, the list appears only while the selection button is checked.
                        If mCAD3DWindow.btnSelezione3D.Checked = True Then
                            IntelliListCAD3D()
                        End If
                    End If
                End If
            Else
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' The open file is compared with slots 2 to 15 in order, and only the first match is acted on.
    ''' </summary>
    Private Sub AggiornaLavoriRecenti()
        'aggiorna il menu "file recenti" della toolstrip

        If var_global.FileThpAperto = My.Settings.LavRec2 Then
            'swap di posizione nella lista
            My.Settings.LavRec2 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec3 Then
            'swap di posizione nella lista
            My.Settings.LavRec3 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec4 Then
            'swap di posizione nella lista
            My.Settings.LavRec4 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec5 Then
            'swap di posizione nella lista
            My.Settings.LavRec5 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec6 Then
            'swap di posizione nella lista
            My.Settings.LavRec6 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec7 Then
            'swap di posizione nella lista
            My.Settings.LavRec7 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec8 Then
            'swap di posizione nella lista
            My.Settings.LavRec8 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec9 Then
            'swap di posizione nella lista
            My.Settings.LavRec9 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec10 Then
            'swap di posizione nella lista
            My.Settings.LavRec10 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec11 Then
            'swap di posizione nella lista
            My.Settings.LavRec11 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec12 Then
            'swap di posizione nella lista
            My.Settings.LavRec12 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec13 Then
            'swap di posizione nella lista
            My.Settings.LavRec13 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec14 Then
            'swap di posizione nella lista
            My.Settings.LavRec14 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto = My.Settings.LavRec15 Then
            'swap di posizione nella lista
            My.Settings.LavRec15 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
            Exit Sub
        ElseIf var_global.FileThpAperto <> My.Settings.LavRec1 Then
            'se è nuovo file
            'aggiorna lavori recenti
            My.Settings.LavRec15 = My.Settings.LavRec14
            My.Settings.LavRec14 = My.Settings.LavRec13
            My.Settings.LavRec13 = My.Settings.LavRec12
            My.Settings.LavRec12 = My.Settings.LavRec11
            My.Settings.LavRec11 = My.Settings.LavRec10
            My.Settings.LavRec10 = My.Settings.LavRec9
            My.Settings.LavRec9 = My.Settings.LavRec8
            My.Settings.LavRec8 = My.Settings.LavRec7
            My.Settings.LavRec7 = My.Settings.LavRec6
            My.Settings.LavRec6 = My.Settings.LavRec5
            My.Settings.LavRec5 = My.Settings.LavRec4
            My.Settings.LavRec4 = My.Settings.LavRec3
            My.Settings.LavRec3 = My.Settings.LavRec2
            My.Settings.LavRec2 = My.Settings.LavRec1
            My.Settings.LavRec1 = var_global.FileThpAperto
        End If
        ' Saving happens only for a new file or one already in slot 1. The swap branches leave
        ' their changes unsaved here.
        My.Settings.Save()

    End Sub


End Class
