Imports System.Drawing.Drawing2D
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports System.Drawing.Imaging
Imports System.IO
Imports CubeOfficeAppCore.AppWindowIDs
Imports System.Drawing.Drawing2D.GraphicsPath
Imports System.Drawing.Drawing2D.Blend

Partial Public Class frm_CAD3D
    Inherits AppSharedCS.STX_ControlBehavior_Form

    Private Sub PicCAD3D_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseDown
        Dim finestraAttiva As ActiveWindowEnum = rito.getActiveWindow()
        ' Outside the Pro3D window the view is rebuilt before the press is handled. Coming from
        ' Pregeo also clears its pending commands.
        If finestraAttiva <> ActiveWindowEnum.Pro3D Then
            If finestraAttiva = ActiveWindowEnum.Pregeo Then
                '.........................................................................................................
                ' Se attivo ripulisco anche i comandi eventualmente caricati durante l'utilizzo del pregeo.
                Call ResettaComandi()
            End If

            '.........................................................................................................
            ' Dimensione tratti di schermo
            Me.Focus()
            ' Costante di zoom per vista 3D
            FattoreGraficaVista3D()

            ' Passo l'origine della vista (verrà aggiornata e spostata in base alla camera)

            InizializzaVista(0)

            ' Stade base.
            DisegnaGrafica3D(Nothing, False, False)


            '.........................................................................................................
        End If

        Dim MyPoint As co3d

        ' Orbit also starts when the axis icon is shown and the press falls in the 100-pixel
        ' top-right corner of the view.
        If e.Button = MouseButtons.Left Then

            ' TASTO sx PREMUTO
            If btnOrbita3D.Checked = True Or (rito.IconaAssi = True And e.X > (rito.FinX3D - 100) And e.Y < 100) Then
                'Passo l'origine della vista (verrà aggiornata e spostata in base alla camera)
                rito.PZoom.x = e.X
                rito.PZoom.y = e.Y
                ' The angles at press time are kept so that orbiting while dragging is measured
                ' from this starting camera.
                R2S3D.AngVertMem = R2S3D.AngVert
                R2S3D.AngOrizMem = R2S3D.AngOriz

                rito.Orbita3D = True
                PicCAD3D.Cursor = New Cursor(New IO.MemoryStream(My.Resources.orbita))

            ElseIf btnPanDinamico3D.Checked = True Then
                rito.PanDin = True
                ' Passo l'origine della vista (verrà aggiornata e spostata in base
                ' alla camera)
                rito.PZoom.x = e.X
                rito.PZoom.y = e.Y

                ' The view extents at press time are kept as the reference for the dynamic pan.
                rito.minX_din = R2S3D.MinX3D
                rito.minY_din = R2S3D.MinY3D
                rito.maxX_din = R2S3D.MaxX3D
                rito.maxY_din = R2S3D.MaxY3D
                PicCAD3D.Cursor = System.Windows.Forms.Cursors.Hand

            Else
                ' Angles are in gon (400 per turn), so PI/200 converts to radians. For example,
                ' AngOriz = 100 gives PI/2, so Beta = 1 and Alfa = 0.
                Dim Beta As Double = Math.Sin(R2S3D.AngOriz * Math.PI / 200)
                Dim Alfa As Double = Math.Cos(R2S3D.AngOriz * Math.PI / 200)
                Dim Delta As Double = Math.Sin(R2S3D.AngVert * Math.PI / 200)
                Dim Gamma As Double = Math.Cos(R2S3D.AngVert * Math.PI / 200)

                'E' tutto uno schifo: non c'è separazione tra comandi rito e pregeo
                ' La determinazione del punto dovrebbe esser fatta immediatamente prima
                ' della chiamata al metodo di gestione dell'evento ?!?!?!
                If rito.CmdIS.VarCmdP = MsgLoader.GetMsg(1089) Then
                    ' For this prompt the click is read straight as plan coordinates at the
                    ' current elevation, skipping the 3D projection.
                    Dim xReal As Single = R2S3D.ScreenToRealX3D(e.X)
                    Dim YReal As Single = R2S3D.ScreenToRealY3D(e.Y)

                    MyPoint.x = xReal
                    MyPoint.y = YReal
                    MyPoint.z = rito.Elevazione
                Else
                    From2Dto3D(R2S3D.DistPtoVis, Beta, Delta, Alfa, Gamma, R2S3D.ScreenToRealX3D(e.X), R2S3D.ScreenToRealY3D(e.Y), rito.Elevazione, MyPoint.x, MyPoint.y, MyPoint.z)
                End If

                If btnSelezione3D.Checked = True Then
                    ' An empty prompt means no command is waiting, so the click goes to grip
                    ' handling.
                    If rito.CmdIS.VarCmdP = "" Then
                        ' Attivo la funzione che mi identifica se è stato cliccato un punto su una linea 
                        ' o un punto finale di un grips
                        ' questa funzione viene comunque attivata anche sull'evento di MouseMove per 
                        ' l'evidenziazione degli elementi
                        Call GestioneGrips3D(e)
                    Else
                        ' Coordinates are sent only when the pending command expects input.
                        ' Otherwise the click does nothing.
                        If rito.CmdIS.VarCmdS > 0 Then
                            ' provo a cliccare lacorrezione sul punto selezionato
                            If rito.CmdIS.VarCmdP = MsgLoader.GetMsg(1089) Then
                                Dim MyPoint_fs As co3d
                                ' Only this branch adds the view origin to x and y before sending.
                                ' The projected point in the other branch is sent as computed.
                                MyPoint_fs.x = MyPoint.x + R2S3D.OrigineVista3D.x
                                MyPoint_fs.y = MyPoint.y + R2S3D.OrigineVista3D.y
                                MyPoint_fs.z = MyPoint.z
                                ' ToString follows the current culture, so a decimal comma is
                                ' turned into a dot before the comma is used as the x,y separator.
                                ' For example, 12,5 and 3,75 become "12.5,3.75".
                                Dim nuovoP1 As String = MyPoint_fs.x.ToString.Replace(",", ".") & "," & MyPoint_fs.y.ToString.Replace(",", ".")
                                ' The screen pixel is recorded together with the coordinates sent.
                                rito.ScrClick.X = e.X
                                rito.ScrClick.Y = e.Y

                                Call InviaComando(nuovoP1, False)
                            Else
                                Dim nuovoP1 As String = MyPoint.x.ToString.Replace(",", ".") & "," & MyPoint.y.ToString.Replace(",", ".")
                                rito.ScrClick.X = e.X
                                rito.ScrClick.Y = e.Y

                                Call InviaComando(nuovoP1, False)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If e.Button = MouseButtons.Middle Then
            ' TASTO cliq (rotellina) PREMUTO
            rito.PanDin = True
            ' Passo l'origine della vista (verrà aggiornata e spostata in base alla camera)
            rito.PZoom.x = e.X
            rito.PZoom.y = e.Y

            rito.minX_din = R2S3D.MinX3D
            rito.minY_din = R2S3D.MinY3D
            rito.maxX_din = R2S3D.MaxX3D
            rito.maxY_din = R2S3D.MaxY3D
            PicCAD3D.Cursor = System.Windows.Forms.Cursors.Hand

        ElseIf e.Button = MouseButtons.Right Then
            ' TASTO dx PREMUTO
            ' Se sto selezionando idichiaro il click del mouse: destro per i files 3d

            If btnSelezione3D.Checked = True Then
                ' Indico al modello vedo dove posizionare il menù
                rito.TastoDestroMouse(e)
            End If
        End If

    End Sub

#Region " Windows Form Designer generated code "

#End Region


End Class
