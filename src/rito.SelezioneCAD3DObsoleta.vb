' Turns a click at drawing coordinates into a snap selection. It asks GestioneMouse_Selezione
' which element class and sub-class lie under the point, draws the snap marker if one was found,
' and hands back the class shifted down by 9000, plus the sub-class, through the ByRef arguments.
' A collapsed MDI container only refreshes the 3D view.
Imports System.Drawing.Point
Imports System.Drawing
Imports System.Drawing.Printing                 'x stampare
Imports System.Drawing.Imaging


Imports ActivationCube

Imports CubeDoc
Imports CubeOfficeAppCore


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    Implements RitoInterfaceDef

    Public Sub obsolete_SelezioneCAD3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        'cdsx, cdsy sono le coordinate in metri alla scala del disegno
        If sup_3D.Ar_3D.Count = 0 Then Exit Sub
        If MainMdiContainer.IsMdiContainerCollapsed Then
            Gest_View3D.CubeView3D(0, 0, 0, Annotations.ActiveMeasPreview)
        Else

            Dim idxCV As Integer = CubeDocumetColl.idx_ActCubeDoc
            Dim classe_ritorno As Integer
            Dim sotto_classe_ritorno As Integer
            Dim psnap As PointF
            Dim disegnaSnap As Boolean = False
            Dim puntoSnap As System.Drawing.PointF
            Dim color_tb As Color
            Dim i_comando_prec As Integer
            Dim i_sub_comando_prec As Integer

            Dim offSetToll As Integer
            Dim sbm As String = ""                                       'sottomenu selezione
            ' Any TipoSel outside 0 to 4 skips the call, so classe_ritorno stays 0 and Snap_i
            ' returns -9000.
            Select Case TipoSel
                Case 0
                    GestioneMouse_Selezione(Me.AxMGView(idxCV), Me.Cad_Tools1, classe_ritorno, sotto_classe_ritorno, psnap, disegnaSnap, puntoSnap, True, Me, cdsx, cdsy)
                Case 1
                    GestioneMouse_Selezione(Me.AxMGView(idxCV), Me.Cad_Tools1, classe_ritorno, sotto_classe_ritorno, psnap, disegnaSnap, puntoSnap, False, Me, cdsx, cdsy, False) 'solo linea

                Case 2, 4
                    GestioneMouse_Selezione(Me.AxMGView(idxCV), Me.Cad_Tools1, classe_ritorno, sotto_classe_ritorno, psnap, disegnaSnap, puntoSnap, True, Me, cdsx, cdsy, False)
                Case 3
                    GestioneMouse_Selezione(Me.AxMGView(idxCV), Me.Cad_Tools1, classe_ritorno, sotto_classe_ritorno, psnap, disegnaSnap, puntoSnap)

            End Select
            ' Classes come back offset by 9000, so a class of 9003 gives command 3.
            i_comando_prec = classe_ritorno - 9000
            i_sub_comando_prec = sotto_classe_ritorno

            If disegnaSnap Then
                ' The Integer assignment rounds the quotient: a TollPixel of 6 gives 4, and 5
                ' gives 3.
                offSetToll = CubeDocumetColl.CV(idxCV).TollPixel / 1.5

                Call SnapScreen(classe_ritorno, sotto_classe_ritorno, Me.AxMGView(idxCV), puntoSnap, color_tb, offSetToll)
                Me.AxMGView(idxCV).Select()
            End If
            Snap_i = i_comando_prec
            Snap_Sub_i = i_sub_comando_prec
        End If

    End Sub

End Class
