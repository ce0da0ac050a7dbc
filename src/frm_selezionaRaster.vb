' A Windows Forms dialog that lists the document's raster images in a grid and resamples each
' ticked one through a stored affine or perspective transform. btnAvanti_Click handles each ticked
' row in turn: it records undo data (the image fields plus a PNG snapshot), copies the raster file
' to a "_cubemgr" sibling and then calls GeorefRaster. GeorefRaster sends every source pixel
' through RotoTraslaPixel into a new bitmap, swaps it into the image, updates the origin and
' scale, and writes a six-line world file beside the copy. vtna and TipoRoto are public and are
' read here but never assigned. The stop button sets Interrompi, which the pixel loop polls
' between DoEvents calls.
Imports System.IO

Imports System.Math

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Color
Imports System.Drawing.Graphics


Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.CubeDocument

Imports CubeOfficeAppCore

Public Class frm_selezionaRaster
    ''' <summary>
    ''' Snapshot names are appended straight to this string, so undo PNGs land at folder &amp;
    ''' "pngtemp…" with no separator inserted.
    ''' </summary>
    Dim mStrTempFolder As String = AppSharedCS.AppParameterSet.GetTempFolder()
    Private mDoc As CubeDocument
    Private mEntRaster As CubeEntRaster
    Private Interrompi As Boolean
    Private Deno As Double '------------> denominatore comune alle trasformazioni di coordinate prospettiche

    '------------> La trasformazione è un array che memorizza i parametri della roto traslazione:
    '------------> l'elemento zero, vtna(0), non è impiegato!
    Public vtna(8) As Double

    '------------> Tipo di trasformazione (affine = 3 - proiettiva = 4)
    Public TipoRoto As Short
    ''' <summary>
    ''' Counts the rasters that GeorefRaster converted during the last Avanti click; it is reset to
    ''' 0 at the start of each click.
    ''' </summary>
    Public AlmenoUno As Integer

    ''' <summary>
    ''' The raster collection is taken from the passed document before InitializeComponent runs.
    ''' ApplicaMessaggi comes after it because it writes to controls the designer code creates.
    ''' </summary>
    Sub New(ByVal doc As CubeDocument)

        mDoc = doc
        mEntRaster = mDoc.GetEntRaster()

        '------------> Chiamata necessaria da Progettazione Windows Form.
        InitializeComponent()

        ApplicaMessaggi()

    End Sub

    Private Sub frm_selezionaRaster_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        FillRasterGrid()
    End Sub

    Private Sub FillRasterGrid()

    End Sub

    Private Sub frm_selezionaRaster_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' The roto-translation reads the cancel from the global flag.
        var_global.Annulla = True
        ' Setting DialogResult on a modal form closes it.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Maps a point in place. For example, with TipoRoto 3, vtna(1..6) = 2,0,10,0,2,5 and (3,4),
    ''' the result is (16,13). With TipoRoto 4 and vtna(7)=0.1, vtna(8)=0, Deno is 1.3 and x becomes
    ''' about 12.31. Any other TipoRoto leaves xtmp and ytmp at 0, so the point becomes (0,0). The
    ''' division is on Doubles, so a zero Deno gives infinity or NaN instead of an exception.
    ''' </summary>
    Public Sub RotoTraslaPixel(ByRef x As Double, ByRef y As Double)

        Dim xtmp, ytmp As Double

        Select Case TipoRoto

            Case 3      '------------> Trasformazione Affine
                xtmp = vtna(1) * x + vtna(2) * y + vtna(3)
                ytmp = vtna(4) * x + vtna(5) * y + vtna(6)

            Case 4    '------------> Trasformazione Subaffine Prospettica
                Deno = x * vtna(7) + y * vtna(8) + 1.0
                xtmp = (vtna(1) * x + vtna(2) * y + vtna(3)) / Deno
                ytmp = (vtna(4) * x + vtna(5) * y + vtna(6)) / Deno
        End Select

        '------------> Registro i nuovi valori delle coordinate
        x = xtmp
        y = ytmp

    End Sub

    ''' <summary>
    ''' Disposes the passed bitmap and hands back the resampled copy through the ByRef parameter.
    ''' Returns False, leaving the image untouched, when the output would be too small or the user
    ''' stops.
    ''' </summary>
    Private Function GeorefRaster(ByRef bmp As Bitmap, ByVal idImg As Integer) As Boolean

        Dim doc As CubeDocument = getActiveDocument()

        Dim Layers As CubeEntLayerM = doc.GetLayers()

        Dim EntRast As CubeEntRaster = doc.GetEntRaster()

        ' Index 0 of these arrays is never used, following the 1-based style of vtna.
        Dim vtrIO(4) As Types.co2d  '------------> Memorizza i vertici della immagine (in pixels)
        Dim vtrImg1(4) As Types.co2d  '------------> Memorizza i vertici trasformati della immagine 1
        Dim Min, Max, MinX, MinY, MaxY As Double
        Dim tmpX As Single
        Dim tmpY As Single
        Dim PixSwImg1, PixAltezzaImg1 As Integer
        Dim PixSwImg1Modificato, PixAltezzaImg1Modificato As Integer  '------------> Sono memorizzati si valori interi di uscita
        Dim fattoreX, fattoreY, fattoreXY As Double
        Dim j, i As Integer
        Dim picImg1 As Bitmap
        Dim g1 As Graphics
        Dim solBrush As New SolidBrush(Color.White)

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ProgBar.Visible = True

        ' The four corners (origin, origin+height, origin+width+height, origin+width) are each
        ' transformed, and their bounding box sets the output extent.
        Dim img As RasterImage = mEntRaster.EntRasterByIndex(idImg)

        '-------------> Inizializza l'array dei vertici
        vtrIO(1).x = img.Origine.x
        vtrIO(1).y = img.Origine.y
        RotoTraslaPixel(vtrIO(1).x, vtrIO(1).y)
        vtrIO(2).x = img.Origine.x
        vtrIO(2).y = img.Origine.y + bmp.Height
        RotoTraslaPixel(vtrIO(2).x, vtrIO(2).y)
        vtrIO(3).x = img.Origine.x + bmp.Width
        vtrIO(3).y = img.Origine.y + bmp.Height
        RotoTraslaPixel(vtrIO(3).x, vtrIO(3).y)
        vtrIO(4).x = img.Origine.x + bmp.Width
        vtrIO(4).y = img.Origine.y
        RotoTraslaPixel(vtrIO(4).x, vtrIO(4).y)

        '-------------> Calcola le coordinate estreme
        Max = vtrIO(1).x
        Min = vtrIO(1).x
        MaxY = vtrIO(1).y
        MinY = vtrIO(1).y

        For i = 2 To 4
            If vtrIO(i).x > Max Then
                Max = vtrIO(i).x
            End If
            If vtrIO(i).x < Min Then
                Min = vtrIO(i).x
            End If
            If vtrIO(i).y > MaxY Then
                MaxY = vtrIO(i).y
            End If
            If vtrIO(i).y < MinY Then
                MinY = vtrIO(i).y
            End If
        Next
        ' MinX and MaxY become the left and top reference edges used to place every mapped pixel.
        MinX = Min

        '-------------> Calcola il fattore di larghezza-altezza dei nuovi pixel
        Select Case TipoRoto
            ' Affine case. With vtna(1)=2, vtna(2)=0, vtna(4)=0, vtna(5)=2: tanth=0, angleWidth=0
            ' and fattoreX=fattoreY=0.5, so a 200-unit wide box gives CInt(200*0.5)+1 = 101
            ' pixels. When vtna(5) is zero the angle is taken as pi/2.
            Case 3
                Dim tanth As Double
                Dim arctanth As Double
                If vtna(5) <> 0 Then
                    tanth = (-vtna(4) / vtna(5))
                    arctanth = Math.Atan(tanth)
                Else
                    arctanth = Math.PI / 2
                End If
                Dim angleWidth As Double
                If vtna(1) ^ 2 + vtna(2) ^ 2 <> 0 Then
                    angleWidth = Math.Asin(vtna(2) / Math.Sqrt(vtna(1) ^ 2 + vtna(2) ^ 2)) - arctanth
                Else
                    angleWidth = 0
                End If
                fattoreX = 1 / Math.Sqrt(vtna(1) ^ 2 + vtna(2) ^ 2) * Math.Cos(angleWidth)
                fattoreY = 1 / Math.Sqrt(vtna(4) ^ 2 + vtna(5) ^ 2)
                If fattoreX < 0 Then fattoreX = fattoreX * -1
                PixSwImg1Modificato = CInt((Max - Min) * fattoreX) + 1
                PixAltezzaImg1Modificato = CInt((MaxY - MinY) * fattoreY) + 1
            ' Perspective case uses one factor, the ratio of the source diagonal to the
            ' transformed box diagonal. A 100x100 bitmap (diagonal 141.42) mapped to a 200x200 box
            ' (diagonal 282.84) gives 0.5 and a 100x100 output, with no +1 added.
            Case 4
                '------------> Determina la larghezza del talloncino della immagine presa come riferimento
                '------------> Pitagora
                Dim SwImgOrig As Double = Math.Sqrt(bmp.Width * bmp.Width + bmp.Height * bmp.Height)

                '------------> Calcola la larghezza trasformata dell'immagine in oggetto
                Dim SwImgTrasf As Double = Math.Sqrt((Max - Min) ^ 2 + (MaxY - MinY) ^ 2)

                '------------> Calcola il fattore di scala
                fattoreXY = SwImgOrig / SwImgTrasf

                PixSwImg1Modificato = CInt((Max - Min) * fattoreXY)
                PixAltezzaImg1Modificato = CInt((MaxY - MinY) * fattoreXY)
                fattoreX = fattoreXY
                fattoreY = fattoreXY
        End Select

        ' A side of 1 in the affine case, or 0 in the perspective one, means the extent rounded
        ' to zero pixels. The bitmap and the image data are then left unchanged.
        If PixAltezzaImg1Modificato <= 1 Or PixSwImg1Modificato <= 1 Then
            ' A TipoRoto other than 3 or 4 leaves both sizes at zero and also ends here.
            MessageBox.Show(MsgLoaderImp.GetMsg(2287), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ProgBar.Visible = False
            solBrush.Dispose()
            Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End If

        ' Disables the grid and the navigation buttons and shows the stop button; each exit after
        ' this point calls it again with True.
        ControlliAttivaDisattiva(False)

        Interrompi = False

        '------------> Calcola tutti i colori di tutti i campi
        picImg1 = New Bitmap(PixSwImg1Modificato, PixAltezzaImg1Modificato)
        g1 = Graphics.FromImage(picImg1)
        ' Areas that no source pixel reaches keep the CAD window's background colour.
        g1.Clear(My.Forms.rito.mCAD2DWindow.PicCADPianta.BackColor)

        ' Zero-based last column and row indexes of the source bitmap.
        PixAltezzaImg1 = bmp.Height - 1
        PixSwImg1 = bmp.Width - 1

        Dim r As Integer

        For j = 0 To PixSwImg1
            ' The bar moves only when the rounded percentage passes its current value, so DoEvents
            ' and the stop check run about once per percent. With 500 columns, j=3 gives 0.6,
            ' which rounds to 1.
            If Math.Round(j / PixSwImg1 * 100) > ProgBar.Value Then
                ProgBar.Value = CInt(j / PixSwImg1 * 100)
                Application.DoEvents()

                ' A stop click is seen only at the next percent step. Yes discards the work and
                ' leaves the bitmap unchanged; No clears the flag and continues.
                If Interrompi Then
                    '------------> Chiedi all'utente
                    If MessageBox.Show(MsgLoaderImp.GetMsg(2289), MsgLoaderImp.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Interrompi = False
                        ProgBar.Visible = False
                        ProgBar.Value = 0
                        picImg1.Dispose()
                        g1.Dispose()
                        solBrush.Dispose()
                        ControlliAttivaDisattiva(True)
                        Windows.Forms.Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If

            For r = 0 To PixAltezzaImg1
                ' Row r is flipped to y = origin.y + height - r, so the top row takes the highest
                ' y, as the world file expects. After the transform, the point is offset from MinX
                ' and MaxY and scaled into output pixels. Each pixel is painted as a 2x2 square,
                ' so neighbouring squares overlap.
                solBrush.Color = bmp.GetPixel(j, r)
                vtrImg1(1).x = img.Origine.x + j
                vtrImg1(1).y = img.Origine.y + PixAltezzaImg1 + 1 - r
                RotoTraslaPixel(vtrImg1(1).x, vtrImg1(1).y)
                tmpX = CSng((vtrImg1(1).x - MinX) * fattoreX)
                tmpY = CSng((MaxY - vtrImg1(1).y) * fattoreY)
                g1.FillRectangle(solBrush, tmpX, tmpY, 2, 2)
            Next
        Next

        ' The clone does not depend on picImg1, so picImg1 and its Graphics can be disposed below.
        bmp.Dispose()

        bmp = CType(picImg1.Clone(), Bitmap)

        ' The new origin is the bottom-left corner of the transformed box. Scale is stored as
        ' world units per output pixel, so a factor of 0.5 becomes 2.
        img.Origine.x = MinX
        img.Origine.y = MinY
        Select Case TipoRoto
            Case 3
                img.FattScalaX = CSng(1 / fattoreX)
                img.FattScalaY = CSng(1 / fattoreY)
            Case 4
                img.FattScalaX = CSng(1 / fattoreXY)
                img.FattScalaY = CSng(1 / fattoreXY)
        End Select

        picImg1.Dispose()
        g1.Dispose()
        solBrush.Dispose()

        Dim filepgw As String
        ' The world-file name is derived from the raster extension, e.g. ".tif" → "tfw". For other
        ' extensions longer than two characters it uses the first and last letters plus "w", so
        ' ".jpeg" gives "jgw". The base name keeps its original case.
        Dim dir As String = img.FileRaster
        Dim FileCome As String = ""


        '------------> Crea un file pgw 
        If Path.GetExtension(dir.ToLower) = ".tif" Then
            FileCome = dir.Substring(0, dir.Length - 3) + "tfw"
        End If
        If Path.GetExtension(dir.ToLower) = ".bmp" Then
            FileCome = dir.Substring(0, dir.Length - 3) + "bpw"
        End If
        If Path.GetExtension(dir.ToLower) = ".jpg" Then
            FileCome = dir.Substring(0, dir.Length - 3) + "jgw"
        End If
        If Path.GetExtension(dir.ToLower) = ".gif" Then
            FileCome = dir.Substring(0, dir.Length - 3) + "gfw"
        End If
        If Path.GetExtension(dir.ToLower) = ".png" Then
            FileCome = dir.Substring(0, dir.Length - 3) + "pgw"
        End If
        If Path.GetExtension(dir.ToLower) = ".exif" Then
            FileCome = dir.Substring(0, dir.Length - 4) + "exw"
        End If
        If FileCome = "" AndAlso Path.GetExtension(dir).Length > 2 Then
            Dim estensione As String = Path.GetExtension(dir.ToLower)
            FileCome = Path.ChangeExtension(dir, estensione.Substring(1, 1) + estensione.Substring(estensione.Length - 1) + "w")
        End If
        filepgw = FileCome
        Dim WriterT As New System.IO.StreamWriter(filepgw, False)

        ' The lines follow world-file order: X pixel size, two zero rotation terms, Y pixel size,
        ' then X and Y of the upper-left corner.
        WriterT.WriteLine(AppSharedCS.NumFormat.MyOutFormat(img.FattScalaX, "0.0000000000", 0)) '------------> Fattore X
        WriterT.WriteLine("0.0000000000")
        WriterT.WriteLine("0.0000000000")
        Dim scaley As Single = img.FattScalaY
        '------------> Fattore Y
        If scaley > 0 Then
            scaley = scaley * -1
        End If
        WriterT.WriteLine(AppSharedCS.NumFormat.MyOutFormat(scaley, "0.0000000000", 0))
        '------------> Active.origin.x point
        WriterT.WriteLine(AppSharedCS.NumFormat.MyOutFormat(img.Origine.x, "0.0000000000", 0))
        '------------> Active.origin.y point
        WriterT.WriteLine(AppSharedCS.NumFormat.MyOutFormat(img.Origine.y + img.Bmp.Height * img.FattScalaY, "0.0000000000", 0))
        WriterT.Close()
        WriterT.Dispose()

        ProgBar.Visible = False
        ControlliAttivaDisattiva(True)


        Windows.Forms.Cursor.Current = Cursors.Default

        Return True

    End Function

    ''' <summary>
    ''' The stop button is visible exactly while the other controls are disabled.
    ''' </summary>
    Public Sub ControlliAttivaDisattiva(ByVal Flag As Boolean)

        btnAvanti.Enabled = Flag
        btnAnnulla.Enabled = Flag
        DataGridViewRaster.Enabled = Flag
        '------------> Gestisce i pulsanti
        If Flag Then
            BtnInterrompi.Visible = False
        Else
            BtnInterrompi.Visible = True
        End If

    End Sub

    Private Sub BtnInterrompi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInterrompi.Click

        ' Only raises the flag; GeorefRaster acts on it at its next progress step.
        Interrompi = True

    End Sub

    ''' <summary>
    ''' Grid row row-1 corresponds to raster index row, since the collection is 1-based. Checkbox
    ''' column 0 selects the rows. The dialog returns OK however many succeed; AlmenoUno carries the
    ''' count.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        Dim row As Integer
        Dim nRaster As Int32

        Dim doc As CubeDocument = getActiveDocument()

        Dim EntRast As CubeEntRaster = doc.GetEntRaster()

        AlmenoUno = 0
        nRaster = mEntRaster.GetCount
        For row = 1 To nRaster
            If CBool(DataGridViewRaster.Rows(row - 1).Cells(0).Value) Then
                '
                '------------> Memorizza  informazioni per undo
                MemorizzaDatiUndoRaster(row, True, 15)
                ProgBar.Value = 0
                '
                '------------> Rototrasla l'entita raster salvando nel file .pgm
                Dim img As RasterImage = mEntRaster.EntRasterByIndex(row)
                Dim bitsXpixel As Imaging.PixelFormat = img.Bmp.PixelFormat
                Dim FileRasterO As String = img.FileRaster
                Dim ext As String = Path.GetExtension(FileRasterO)
                ' For example "C:\maps\a.tif" becomes "C:\maps\a_cubemgr.tif". Any earlier copy is
                ' deleted first, and the world file is written beside this copy, not the original.
                Dim FileRaster1 As String = Path.GetDirectoryName(FileRasterO) & "\" & Path.GetFileNameWithoutExtension(FileRasterO) & "_cubemgr" & ext
                If File.Exists(FileRaster1) Then File.Delete(FileRaster1)
                File.Copy(FileRasterO, FileRaster1)
                img.FileRaster = FileRaster1
                If GeorefRaster(img.Bmp, row) Then AlmenoUno += 1
            End If


        Next

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Writes one record between ReindirFileUndo and MemUndo.Close. Its order is code, window id as
    ''' Short, index, origin, scales, layer, palette flag, transparency flag, colour ARGB and file
    ''' name. It ends with either 1S and a PNG path or 0S, so any reader must follow the same order.
    ''' </summary>
    Private Sub MemorizzaDatiUndoRaster(ByVal idImg As Integer, ByVal SiSalva As Boolean, ByVal CodeUndo As Short)

        Dim AW As AppWindowIDs.ActiveWindowEnum = My.Forms.rito.getActiveWindow
        Dim activeDoc As CubeDocument = getActiveDocument()

        Dim EntRasterScan As CubeEntRaster = activeDoc.GetEntRaster

        Dim rimget As RasterImage = mEntRaster.EntRasterByIndex(idImg)

        '----------------> Rileggi la memoria di undo
        ReindirFileUndo()

        '----------------> Scrive il codice
        MemUndo.Write(CodeUndo)

        '----------------> Scrive il codice della finestra
        MemUndo.Write(CShort(AW))

        MemUndo.Write(idImg)

        MemUndo.Write(rimget.Origine.x)
        MemUndo.Write(rimget.Origine.y)
        MemUndo.Write(rimget.FattScalaX)
        MemUndo.Write(rimget.FattScalaY)
        MemUndo.Write(rimget.Layer)
        MemUndo.Write(rimget.PaletteByLayer)
        MemUndo.Write(rimget.TraspON)
        MemUndo.Write(rimget.TraspColor.ToArgb)
        MemUndo.Write(rimget.FileRaster)

        '------------> Memorizza anche l'immagine
        '------------> Salva lo stato ed aumenta il valore delle cancellazioni undo
        If SiSalva Then
            SalvaRasterUndo(idImg)
        Else
            MemUndo.Write(0S)
        End If

        MemUndo.Close()

    End Sub

    ''' <summary>
    ''' Uses the first free name from pngtemp&lt;idimg&gt;&lt;i&gt;.png with i from 1 to 2000. Names
    ''' can coincide, since image 1 / i=12 and image 11 / i=2 both give "pngtemp112.png". The
    ''' File.Exists check keeps an existing file from being overwritten.
    ''' </summary>
    Private Sub SalvaRasterUndo(ByVal idimg As Integer)

        Dim activeDoc As CubeDocument = getActiveDocument()
        Dim EntRasterScan As CubeEntRaster = activeDoc.GetEntRaster
        Dim scritto As Boolean = False

        Try
            '------------> Trova il nome del file
            Dim i As Short
            Dim rimget As RasterImage = mEntRaster.EntRasterByIndex(idimg)
            i = 1
            Do Until i > 2000
                If Not File.Exists(mStrTempFolder & "pngtemp" & idimg.ToString.Trim & i.ToString.Trim & ".png") Then
                    rimget.Bmp.Save(mStrTempFolder & "pngtemp" & idimg.ToString.Trim & i.ToString.Trim & ".png", Drawing.Imaging.ImageFormat.Png)
                    MemUndo.Write(1S)
                    MemUndo.Write(mStrTempFolder & "pngtemp" & idimg.ToString.Trim & i.ToString.Trim & ".png")
                    scritto = True
                    Exit Do
                End If
                i += 1S
            Loop
        Catch ex As Exception
            MessageBox.Show(MsgLoaderImp.GetMsg(1752) + vbCrLf + ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' If Save throws or no name is free, the record still ends with a 0S flag.
        If Not scritto Then
            MemUndo.Write(0S)
        End If

    End Sub

    ''' <summary>
    ''' Loads localized captions by message id. The stop button shares message 2290 with the title
    ''' of the stop confirmation box.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        'Imposta i messaggi
        ColonnaStazione.HeaderText = MsgLoaderImp.GetMsg(2532)
        ColonnaHstazione.HeaderText = MsgLoaderImp.GetMsg(2533)
        lbl_istruz.Text = MsgLoaderImp.GetMsg(2534)
        btnAnnulla.Text = MsgLoaderImp.GetMsg(127)
        btnAvanti.Text = MsgLoaderImp.GetMsg(70034)
        BtnInterrompi.Text = MsgLoaderImp.GetMsg(2290)
        Me.Text = MsgLoaderImp.GetMsg(2535)
    End Sub

End Class
