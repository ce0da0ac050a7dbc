Imports System.IO

Namespace AppShared
    ' The record codes the command files take from AppShared (same numbering as below).
    Public Enum TipoComandoUndo As Short
        ''' <summary>
        ''' 6 and 32 are matched in Applica: 6 restores saved entities, 32 restores topo point data.
        ''' </summary>
        ComandoSingolo = 1
        ComandoMacroCancellazione = 6
        ComandoMacroModificaPuntiTopo = 32
    End Enum
End Namespace

Namespace CubeOfficeAppCore

    ' Record codes named by the command files. They share one numbering with the plain numbers the other
    ' writers use (1 create, 3 move, 7 modify ...), and a name takes the number of the layout it writes.
    Public Enum UndoIds As Short
        ''' <summary>
        ''' 1 removes the entities added after a stored count; 2 has its own layout, trimming and
        ''' then rewriting one entity.
        ''' </summary>
        UndoCreaNuovoDisegno = 1
        UndoModificaDisegno = 2
    End Enum

    Public Enum CubeUndoOpCode As Short
        ''' <summary>
        ''' 36 trims entities, topo points and layers to three stored counts; 46 trims point clouds;
        ''' 47 rewrites topo point coordinates.
        ''' </summary>
        UNDO_UNDOGROUP = 36
        UNDO_ADDPOINTCLOUD = 46
        UNDO_EQUIDISTANCEPOINTS4 = 47
    End Enum

    Public Enum UnDoTypeEnum As Short
        ''' <summary>
        ''' 42 marks the newer DEMs as deleted rather than removing them.
        ''' </summary>
        ImportaDEM = 42
    End Enum

    Public Class UndoStack
        Public Enum ElementType As Short
            ''' <summary>
            ''' 53 and 55 join the entity cases, 51 the active layer and 52 the topo points; 54 is
            ''' matched as a plain number with the topo points.
            ''' </summary>
            DefaultLayer = 51
            TopoPointsZModifyAll = 52
            CADCopy = 53
            DimensionsSet = 55
        End Enum
    End Class

    ' Takes back the last recorded action. Every action is one file (see var_global.ReindirFileUndo); the
    ' newest is read, applied to the active document and deleted.
    Public Class undo

        ''' <summary>
        ''' 12 removes a placed raster; the other codes restore one raster's saved state.
        ''' </summary>
        Public Enum UndoCodeEnum As Short
            UndoPiazzaRaster = 12
            UndoRaster13 = 13
            UndoRaster14 = 14
            UndoRaster15 = 15
            UndoRaster22 = 22
            UndoJoinPictureToDocumentCoordinates = 137
            UndoGeoreferenziaRaster = 138
        End Enum

        ''' <summary>
        ''' The first four bytes of every record file: the code, then the window, each an Int16.
        ''' </summary>
        Public Structure UndoHeader
            Public code As UndoCodeEnum
            Public window As AppWindowIDs.ActiveWindowEnum
        End Structure

        ''' <summary>
        ''' Count of stored records and also the number of the newest: the files are undo1 to undoN,
        ''' and annulla_azione takes them from the top.
        ''' </summary>
        Friend Shared NumeroAzioni As Integer
        ''' <summary>
        ''' One folder per process id under the temp path, so two running instances keep separate
        ''' histories; the path is fixed on first use of the class.
        ''' </summary>
        Private Shared ReadOnly mCartella As String = Path.Combine(Path.GetTempPath(), "undo_" & Process.GetCurrentProcess().Id)

        Friend Shared Function FileAzione(ByVal n As Integer) As String
            ' Creating the folder here means no writer has to; an existing folder is left as it
            ' is.
            Directory.CreateDirectory(mCartella)
            Return Path.Combine(mCartella, "undo" & n & ".tmp")
        End Function

        Friend Shared Sub SvuotaStoria()
            ' Deletes from the newest down to 1; File.Delete does not fail on a missing file, so a
            ' gap does not stop the loop.
            While NumeroAzioni > 0
                File.Delete(FileAzione(NumeroAzioni))
                NumeroAzioni -= 1
            End While
        End Sub

        ' Code and window of the newest record; code 0 when there is none.
        Public Function LastCodeUndo() As UndoHeader
            Dim h As UndoHeader
            ' With no record the header keeps its defaults, code 0.
            If NumeroAzioni = 0 Then Return h
            Using r As New BinaryReader(File.OpenRead(FileAzione(NumeroAzioni)))
                h.code = CType(r.ReadInt16(), UndoCodeEnum)
                h.window = CType(r.ReadInt16(), AppWindowIDs.ActiveWindowEnum)
            End Using
            Return h
        End Function

        Public Sub annulla_azione()
            If NumeroAzioni = 0 Then Return
            Dim nome As String = FileAzione(NumeroAzioni)
            Using r As New BinaryReader(File.OpenRead(nome))
                Dim code As Short = r.ReadInt16()
                ' The window field is skipped: the record is applied to the active document
                ' whatever window wrote it.
                r.ReadInt16()
                Applica(code, r, var_global.getActiveDocument())
            End Using
            ' The reader is closed before the delete; if Applica throws, both the file and the
            ' count stay, so the record is still the newest.
            File.Delete(nome)
            NumeroAzioni -= 1
        End Sub

        Private Shared Sub Applica(ByVal code As Short, ByVal r As BinaryReader, ByVal doc As CubeDoc.CubeDocument)
            Dim ents As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()
            ' Codes are grouped by layout, mixing enum names and plain numbers; a code in no group
            ' reads nothing, yet its record is still deleted.
            Select Case code
                Case UndoIds.UndoCreaNuovoDisegno, 4, 8, 38, 40, UndoStack.ElementType.CADCopy, CubeDoc.Types.UndoEvents.urDelPoly
                    ' Entities added after the count are removed.
                    ents.DeleteAllPointsAfterIndex(r.ReadInt32())
                Case 3, 5, AppShared.TipoComandoUndo.ComandoMacroCancellazione, 7, 9, 10, 16, 19, 24, 25, 26, 27, 37, 48, 97, 210,
                     UndoStack.ElementType.DimensionsSet, CubeDoc.Types.UndoEvents.urModPoly,
                     CubeDoc.Types.UndoCodici.SelIns_UnisciPolilinee, CubeDoc.Types.UndoCodici.ModifCont_PolilineeQuota
                    ' The loop bound is read once: a count, then that many entity records; a count
                    ' of 0 restores nothing.
                    For i As Integer = 1 To r.ReadInt32()
                        RipristinaEntita(r, ents)
                    Next
                ' The count to trim to follows the records in the stream, so restoring has to come
                ' first.
                Case 29
                    For i As Integer = 1 To r.ReadInt32()
                        RipristinaEntita(r, ents)
                    Next
                    ents.DeleteAllPointsAfterIndex(r.ReadInt32())
                Case UndoIds.UndoModificaDisegno
                    ents.DeleteAllPointsAfterIndex(r.ReadInt32())
                    Dim d As CubeDoc.Types.Disegno = ents.EntDisPiantaByIndex(r.ReadInt32())
                    d.EntityType = r.ReadInt16()
                    ' Vertices here run 1..n, unlike the 0..n of RipristinaEntita.
                    Dim n As Integer = r.ReadInt32()
                    d.SetVertexCount(n)
                    For j As Integer = 1 To n
                        d.set_VertexCoords(j, LeggiPunto(r))
                    Next
                Case 28
                    ' The upper bound is count − 1, with two columns: 2 pairs give coppie(1, 1),
                    ' and 0 pairs give an empty array.
                    Dim coppie(r.ReadInt32() - 1, 1) As Integer
                    For i As Integer = 0 To coppie.GetUpperBound(0)
                        coppie(i, 0) = r.ReadInt32()
                        coppie(i, 1) = r.ReadInt32()
                    Next
                    ' Swaps are undone newest first: swaps (1,2) then (2,3) are undone as (2,3)
                    ' then (1,2), which puts each entity back.
                    For i As Integer = coppie.GetUpperBound(0) To 0 Step -1
                        ents.SwapEntities(coppie(i, 0), coppie(i, 1))
                    Next
                Case 31, AppShared.TipoComandoUndo.ComandoMacroModificaPuntiTopo, 33, 34, 35, 54, 98, 124, 134, UndoStack.ElementType.TopoPointsZModifyAll
                    Dim punti As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
                    For i As Integer = 1 To r.ReadInt32()
                        ' Each point reads its own data, so the point type decides how much of the
                        ' stream it takes.
                        punti.PointByIndex(r.ReadInt32()).ReadDataFromUndoStream(r)
                    Next
                Case 43, 44, 45, 135, CubeDoc.Types.FunctionsInterCode.ModificaStatoContorni
                    Dim contorni As CubeDoc.CubeContorni = doc.GetContorni()
                    For i As Integer = 1 To r.ReadInt32()
                        contorni.ContornoByIndex(r.ReadInt32()).ReadDataFromUndoStream(r)
                    Next
                    ' 135 (outline split) ends with the count before the new outlines.
                    If code = 135 Then contorni.DeleteAllContorniAfterIndex(r.ReadInt32())
                ' Three counts in this order: entities, topo points, layers.
                Case CubeUndoOpCode.UNDO_UNDOGROUP, 136
                    ents.DeleteAllPointsAfterIndex(r.ReadInt32())
                    doc.GetPuntiTopo().DeleteAllPointsAfterIndex(r.ReadInt32())
                    doc.GetLayers().DeleteAllLayersAfterIndex(r.ReadInt32())
                Case CubeUndoOpCode.UNDO_EQUIDISTANCEPOINTS4, 30, 50
                    Dim punti As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
                    Dim n As Integer = r.ReadInt32()
                    ' Points after n are removed, then points 1..n each read back their
                    ' coordinates and origin, so the record holds one block per remaining point.
                    punti.DeleteAllPointsAfterIndex(n)
                    For i As Integer = 1 To n
                        punti.PointByIndex(i).ReadCoordsOriginDataFromUndoStream(r)
                    Next
                Case CubeUndoOpCode.UNDO_ADDPOINTCLOUD
                    ' The record holds the count before the import; the clouds are numbered from 0.
                    doc.GetPointClouds().DeleteAllPointCloudsAfterIndex(r.ReadInt32() - 1)
                Case UnDoTypeEnum.ImportaDEM
                    Dim dems As CubeDoc.CubeDEMs = doc.GetDEMs()
                    Dim n As Integer = r.ReadInt32()
                    ' DEMs are counted from 0 here: those from index n up are marked; n at or
                    ' above the count marks none.
                    For i As Integer = n To dems.GetCount() - 1
                        dems.DEMByIndex(i).MarkAsDeleted()
                    Next
                Case 41, CubeDoc.Types.UndoEvents.urDelCnt
                    doc.GetContorni().DeleteAllContorniAfterIndex(r.ReadInt32())
                Case 128
                    ' The automatic boundary writes the layer count as a Short.
                    doc.GetLayers().DeleteAllLayersAfterIndex(r.ReadInt16())
                Case UndoCodeEnum.UndoPiazzaRaster
                    ' The placements write the index (from 1) of the new raster as a Short; it and those after go.
                    doc.GetEntRaster().DeleteAllEntRasterAfterIndex(r.ReadInt16() - 1)
                Case 13, 14, 15, 22, 49, UndoCodeEnum.UndoGeoreferenziaRaster, UndoCodeEnum.UndoJoinPictureToDocumentCoordinates
                    RipristinaRaster(r, doc.GetEntRaster())
                Case 20
                    Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
                    ' For each layer: its index, then visibility and lock as two Booleans.
                    For i As Integer = 1 To r.ReadInt32()
                        Dim l As CubeDoc.Types.Layer = layers.LayerByIndex(r.ReadInt32())
                        l.Visibile = r.ReadBoolean()
                        l.Bloccato = r.ReadBoolean()
                    Next
                Case UndoStack.ElementType.DefaultLayer
                    Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
                    ' The stored index is read with the type of the current active index, the type
                    ' it was written with.
                    layers.SetActiveLayerIndex(LeggiCome(r, layers.GetActiveLayerIndex()))
            End Select
        End Sub

        ' One record of rito.MemorizzaDatiUndoCAD: index, type, the style fields, the two strings and the
        ' vertices 0..n. Each field is read with the type it has on the entity, as it was written; Num
        ' (the vertex count) follows from the vertices.
        Private Shared Sub RipristinaEntita(ByVal r As BinaryReader, ByVal ents As CubeDoc.CubeEntDisPianta)
            Dim d As CubeDoc.Types.Disegno = ents.EntDisPiantaByIndex(r.ReadInt32())
            d.EntityType = r.ReadInt16()
            d.Colore = LeggiCome(r, d.Colore)
            d.Flags = LeggiCome(r, d.Flags)
            d.Layer = LeggiCome(r, d.Layer)
            ' Num is read only to move past it; the vertex count below sets it.
            LeggiCome(r, d.Num)
            d.NumBlocco = LeggiCome(r, d.NumBlocco)
            d.Spessore = LeggiCome(r, d.Spessore)
            d.TipoLin = LeggiCome(r, d.TipoLin)
            d.Stri = r.ReadString()
            d.StriNomi = r.ReadString()
            Dim n As Integer = r.ReadInt32()
            d.SetVertexCount(n)
            ' 0 To n reads n + 1 vertices: n = 2 reads three points.
            For j As Integer = 0 To n
                d.set_VertexCoords(j, LeggiPunto(r))
            Next
        End Sub

        ' The layout of rito.MemorizzaDatiUndoRaster.
        Private Shared Sub RipristinaRaster(ByVal r As BinaryReader, ByVal raster As CubeDoc.CubeEntRaster)
            Dim ri As CubeDoc.Types.RasterImage = raster.EntRasterByIndex(r.ReadInt32())
            ' The origin is taken out, changed and assigned back through the property so the new x
            ' and y reach ri.
            Dim o = ri.Origine
            o.x = LeggiCome(r, o.x)
            o.y = LeggiCome(r, o.y)
            ri.Origine = o
            ri.FattScalaX = LeggiCome(r, ri.FattScalaX)
            ri.FattScalaY = LeggiCome(r, ri.FattScalaY)
            ri.Layer = LeggiCome(r, ri.Layer)
            ri.PaletteByLayer = LeggiCome(r, ri.PaletteByLayer)
            ri.TraspON = r.ReadBoolean()
            ' The colour is stored as one ARGB Int32.
            ri.TraspColor = Color.FromArgb(r.ReadInt32())
            ri.FileRaster = r.ReadString()
            ' 1 means a path to a saved bitmap follows; any other value keeps the current image.
            If r.ReadInt16() = 1 Then
                Dim salvata As String = r.ReadString()
                ' The file-backed bitmap is copied and disposed at once, so GDI+ does not keep the
                ' saved file locked.
                Using b As New Bitmap(salvata)
                    ri.Bmp = New Bitmap(b)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Three Doubles, x, y, z: 24 bytes per point.
        ''' </summary>
        Private Shared Function LeggiPunto(ByVal r As BinaryReader) As CubeDoc.Types.co3d
            Dim p As CubeDoc.Types.co3d
            p.x = r.ReadDouble()
            p.y = r.ReadDouble()
            p.z = r.ReadDouble()
            Return p
        End Function

        ''' <summary>
        ''' The model gives only its runtime type, never its value; Boolean to Double each have
        ''' their own reader, any other type reads a string, and a Nothing model throws on GetType.
        ''' The Object result is converted back on assignment.
        ''' </summary>
        Private Shared Function LeggiCome(ByVal r As BinaryReader, ByVal modello As Object) As Object
            Select Case Type.GetTypeCode(modello.GetType())
                Case TypeCode.Boolean : Return r.ReadBoolean()
                Case TypeCode.Byte : Return r.ReadByte()
                Case TypeCode.Int16 : Return r.ReadInt16()
                Case TypeCode.Int32 : Return r.ReadInt32()
                Case TypeCode.Int64 : Return r.ReadInt64()
                Case TypeCode.Single : Return r.ReadSingle()
                Case TypeCode.Double : Return r.ReadDouble()
                Case Else : Return r.ReadString()
            End Select
        End Function

        ' A renamed survey point keeps its place in the outline's vertex names ("A|B|C|").
        Public Sub CambiaNomePuntoContorno(ByVal idx As Integer, ByVal OldName As String, ByVal NewName As String)
            Dim c As CubeDoc.Contorno = var_global.getActiveDocument().GetContorni().ContornoByIndex(idx)
            ' Splitting "A|B|C|" gives a last empty name, which Join restores: renaming B to X
            ' gives "A|X|C|". Every equal name is replaced.
            Dim nomi() As String = c.StriPunti.Split("|"c)
            For i As Integer = 0 To nomi.Length - 1
                If nomi(i) = OldName Then nomi(i) = NewName
            Next
            c.StriPunti = String.Join("|", nomi)
        End Sub

        ''' <summary>
        ''' The images named after the point in the job's folder (OldName.jpg, OldName.tif with its
        ''' world file ...) take the new name; NomeImgMinimap is the renamed image, "" when there is none.
        ''' </summary>
        Public Sub CambiaNomePuntoSuImmagini(ByVal OldName As String, ByVal NewName As String, ByRef NomeImgMinimap As String)
            ' Set first so it is "" on every early return.
            NomeImgMinimap = ""
            Dim cartella = IO.Path.GetDirectoryName(var_global.FileThpAperto)
            ' A file path with no folder, or Nothing, gives a folder equal to "", and nothing is
            ' renamed.
            If cartella = "" OrElse Not IO.Directory.Exists(cartella) Then Return
            For Each f In IO.Directory.GetFiles(cartella, OldName & ".*")
                Dim nuovo = IO.Path.Combine(cartella, NewName & IO.Path.GetExtension(f))
                ' A target that already exists is not overwritten; that file keeps its old name.
                If IO.File.Exists(nuovo) Then Continue For
                IO.File.Move(f, nuovo)
                ' Only the first renamed image file is reported; which one that is depends on the
                ' order GetFiles returns.
                If NomeImgMinimap = "" AndAlso {".jpg", ".jpeg", ".png", ".bmp", ".gif", ".tif", ".tiff"}.Contains(IO.Path.GetExtension(f).ToLower()) Then NomeImgMinimap = nuovo
            Next
        End Sub

    End Class

End Namespace
