Imports System.Xml.Linq
Imports CubeDoc
Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    ''' <summary>Google Earth export: a KML file and the KMZ (zip holding doc.kml) beside it.</summary>
    Public Class KMLExport

        Private Shared ReadOnly Ns As XNamespace = "http://www.opengis.net/kml/2.2"

        ''' <summary>
        ''' rilieviGPS: the GPS stations and rover points, with a line from each base to its rovers when
        ''' linee is set (colour alpha as two hex digits, width in pixels); database: the point's extra data
        ''' in its description; puntoDIR: the survey points whose position comes from GPS (their mean WGS84
        ''' position). scalaIcone sizes the icons; etichette False hides the names. fotografie has no data
        ''' in the document to add. False with a message when nothing can be written.
        ''' </summary>
        Public Shared Function CreaFileKML(fileKML As String, rilieviGPS As Boolean, database As Boolean, fotografie As Boolean, puntoDIR As Boolean,
                                           alpha As String, larghezza As String, scalaIcone As Double, linee As Boolean, etichette As Boolean) As Boolean
            Dim doc = var_global.getActiveDocument()
            Dim cartella As New XElement(Ns + "Document", New XElement(Ns + "name", IO.Path.GetFileNameWithoutExtension(fileKML)),
                New XElement(Ns + "Style", New XAttribute("id", "p"),
                    New XElement(Ns + "IconStyle", New XElement(Ns + "scale", scalaIcone)),
                    New XElement(Ns + "LabelStyle", New XElement(Ns + "scale", If(etichette, 1, 0))),
                    New XElement(Ns + "LineStyle", New XElement(Ns + "color", alpha & "0000FF"), New XElement(Ns + "width", larghezza))))
            Dim n = 0
            If rilieviGPS Then
                For Each s In doc.Fieldbook.Surveys
                    Dim f As New XElement(Ns + "Folder", New XElement(Ns + "name", s.Titolo))
                    For Each st In s.GPSStations.Where(Function(x) Not x.IsDeleted())
                        Dim gb As co3g
                        If Not st.GetGeogDegAtGround(gb) Then Continue For
                        f.Add(Segnaposto(st.name, Descrizione(st, database), gb))
                        n += 1
                        For Each b In st.Baselines.Where(Function(x) Not x.IsDeleted())
                            Dim g As co3g
                            If Not b.GetGeogDegAtGround(g) Then Continue For
                            f.Add(Segnaposto(b.name, Descrizione(b, database), g))
                            n += 1
                            If linee Then f.Add(New XElement(Ns + "Placemark", New XElement(Ns + "styleUrl", "#p"),
                                New XElement(Ns + "LineString", New XElement(Ns + "coordinates", Coord(gb) & " " & Coord(g)))))
                        Next
                    Next
                    cartella.Add(f)
                Next
            End If
            If puntoDIR Then
                Dim f As New XElement(Ns + "Folder", New XElement(Ns + "name", "Punti"))
                For Each p In doc.PuntiTopo.Items.Where(Function(x) Not x.IsDeleted())
                    Dim g As co3g
                    If Not p.GetAverageGeoDegCoordsAtGround(g) Then Continue For
                    f.Add(Segnaposto(p.Nome, p.Descrizione, g))
                    n += 1
                Next
                cartella.Add(f)
            End If
            If n = 0 Then
                MessageBox.Show(MsgLoaderImp.GetMsg(1995), MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            Dim kml As New XDocument(New XElement(Ns + "kml", cartella))
            kml.Save(fileKML)
            Dim kmz = IO.Path.ChangeExtension(fileKML, ".kmz")
            If IO.File.Exists(kmz) Then IO.File.Delete(kmz)
            Using z = IO.Compression.ZipFile.Open(kmz, IO.Compression.ZipArchiveMode.Create)
                Using w As New IO.StreamWriter(z.CreateEntry("doc.kml").Open())
                    kml.Save(w)
                End Using
            End Using
            Return True
        End Function

        Private Shared Function Coord(g As co3g) As String
            Return Num(g.Lon) & "," & Num(g.Lat) & "," & Num(g.Alt)
        End Function

        Private Shared Function Segnaposto(nome As String, descr As String, g As co3g) As XElement
            Return New XElement(Ns + "Placemark", New XElement(Ns + "name", nome), New XElement(Ns + "description", descr),
                New XElement(Ns + "styleUrl", "#p"), New XElement(Ns + "Point", New XElement(Ns + "coordinates", Coord(g))))
        End Function

        Private Shared Function Descrizione(g As CubeBaseGPSStation, database As Boolean) As String
            If Not database Then Return g.info
            Return String.Join(vbLf, {g.info}.Concat(g.OggettoAssociato.Select(Function(o, i) o & ": " & If(i < g.ValoreOggetto.Count, g.ValoreOggetto(i), ""))))
        End Function

    End Class

End Namespace
