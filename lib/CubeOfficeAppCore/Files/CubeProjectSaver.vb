Imports CubeDoc

Namespace CubeOfficeAppCore

    Public Class CubeProjectSaver

        ''' <summary>
        ''' Carries the job settings inherited from ImpostazioniLavoro together with the save
        ''' options; the whole object goes to ScriviLavoro, so the settings written are the ones the
        ''' caller filled in here.
        ''' </summary>
        Public Class SalvaFileLavoroInParams
            Inherits ImpostazioniLavoro
            ''' <summary>The document to write; Nothing writes the active one.</summary>
            Public DocToSave As CubeDocument
            Public FileLavoro As String = ""
            ''' <summary>
            ''' True keeps errors silent and leaves var_global.Salvato untouched.
            ''' </summary>
            Public IsAutosave As Boolean
            ''' <summary>
            ''' Source of the preview line; Nothing writes an empty preview.
            ''' </summary>
            Public BufferBitmapPianta As Bitmap
        End Class

        ''' <summary>
        ''' Writes the job file. A save of the active document that is not an autosave marks the job saved
        ''' (the caller binds the file name). Errors are shown and leave the job unsaved.
        ''' </summary>
        Public Shared Function SalvaLavoro(p As SalvaFileLavoroInParams) As Boolean
            Dim doc As CubeBaseDocument = If(p.DocToSave, var_global.getActiveDocument())
            Try
                ' The content goes to FileLavoro plus ".tmp" first, and the old file is deleted
                ' and replaced only after ScriviLavoro returns, so an error while writing leaves
                ' the previous job file in place.
                Dim tmp = p.FileLavoro & ".tmp"
                FileLavoroTHP.ScriviLavoro(tmp, doc, p, Anteprima.StringaAnteprima(p.BufferBitmapPianta))
                If IO.File.Exists(p.FileLavoro) Then IO.File.Delete(p.FileLavoro)
                IO.File.Move(tmp, p.FileLavoro)
            Catch ex As Exception
                ' Autosaves still return False on failure; only the message box is skipped.
                If Not p.IsAutosave Then MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            ' Keyed on DocToSave being Nothing, not on which document was written: passing the
            ' active document explicitly in DocToSave writes it but does not set Salvato.
            If Not p.IsAutosave AndAlso p.DocToSave Is Nothing Then var_global.Salvato = True
            Return True
        End Function

    End Class

    Public Class CubeProjectLoader

        Public Class ApriFileLavoroInParams
            Public FileLavoro As String = ""
        End Class

        Public Class ApriFileLavoroInOutParams
            Public MinAutosave As Short
        End Class

        Public Class ApriFileLavoroOutParams
            Inherits ImpostazioniLavoro
        End Class

        ''' <summary>True after a load whose field book holds GPS stations: the caller turns the survey schema on.</summary>
        Public Shared TracciaBasi As Boolean

        ''' <summary>Reads the job file into the active document; False (with a message) when it can't be read.</summary>
        Public Shared Function ApriFileLavoro(inP As ApriFileLavoroInParams, io As ApriFileLavoroInOutParams, outP As ApriFileLavoroOutParams) As Boolean
            ' Cleared first, so any failed load leaves it False.
            TracciaBasi = False
            Dim doc As CubeBaseDocument = var_global.getActiveDocument()
            Try
                Dim sez = FileLavoroTHP.LeggiSezioni(inP.FileLavoro)
                Dim righe As List(Of String) = Nothing
                ' Settings land in outP before the later steps, and they stay there even when one
                ' of those steps fails and the method returns False.
                If sez.TryGetValue("[variabili]", righe) Then FileLavoroTHP.LeggiVariabili(righe, outP, Nothing)
                ' Set before any document data is read; the Finally block resets it on success and
                ' on error alike, so an exception never leaves the document in loading state.
                doc.Loading = True
                ' A file with no [variabili] section is rejected as invalid data and reaches the
                ' same message and False as any read error.
                If Not sez.ContainsKey("[variabili]") Then Throw New IO.InvalidDataException(inP.FileLavoro)
                ' When LeggiDocumento returns False, the sections go through AggiungiBlocco
                ' instead, with all four numeric arguments zero and nessuno discarded.
                If Not FileLavoroTHP.LeggiDocumento(sez, doc) Then
                    ' A block file: only the fixed sections.
                    Dim nessuno As Boolean
                    FileLavoroTHP.AggiungiBlocco(sez, doc, 0, 0, 0, 0, nessuno)
                    ' Clears the selection on all drawing entities and on every item of PuntiTopo,
                    ' so the merged content does not arrive selected.
                    doc.EntDisPianta.UnselectAll()
                    doc.PuntiTopo.Items.ForEach(Sub(pt) pt.Sel = False)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Finally
                doc.Loading = False
            End Try
            TracciaBasi = doc.Fieldbook.Surveys.Any(Function(s) s.GPSStations.Count > 0)
            Return True
        End Function

    End Class

    ''' <summary>A job template (.tht): the settings, layers, line types and reference system, no data.</summary>
    Public Class CubePrjTemplateSaver

        ''' <summary>
        ''' Names of public fields of CubeBaseDocument used through reflection: the saver writes one
        ''' [doc:Name] section per name and the loader passes the same array to LeggiDocumento, so
        ''' each name must match a field exactly or GetField returns Nothing and GetValue fails.
        ''' </summary>
        Friend Shared ReadOnly CampiModello As String() = {"Layers", "LineTable", "RefSys"}

        Public Shared Sub SalvaModelloLavoro(FileLavoro As String, ScalaPianta As Single, SpessoriVideo As Boolean, DMOffSet1 As Single, DMOffSet2 As Single,
                                             DMTipoSimb As Short, DMPrec As Short, DMSopprimi As Short, DMSimb As Single, DMHText As Single, DMPosQt As Short,
                                             DMFont As String, DMPrefix As String, DMSuffix As String, DMTpSimbQt As Short, DMSimbQt As Single,
                                             Elevazione As Double, ModoQuota As Short, PosFincSez As Short(), MaxZ_V3D As Double, MinZ_V3D As Double)
            ' PosFincSez is cloned so the settings object does not share the caller's array.
            Dim imp As New ImpostazioniLavoro With {.ScalaPianta = ScalaPianta, .SpessoriVideo = SpessoriVideo, .DMOffSet1 = DMOffSet1, .DMOffSet2 = DMOffSet2,
                .DMTipoSimb = DMTipoSimb, .DMPrec = DMPrec, .DMSopprimi = DMSopprimi, .DMSimb = DMSimb, .DMHText = DMHText, .DMPosQt = DMPosQt,
                .DMFont = DMFont, .DMPrefix = DMPrefix, .DMSuffix = DMSuffix, .DMTpSimbQt = DMTpSimbQt, .DMSimbQt = DMSimbQt, .Elevazione = Elevazione,
                .ModoQuota = ModoQuota, .PosFincSez = CType(PosFincSez.Clone(), Short()), .MaxZ_V3D = MaxZ_V3D, .MinZ_V3D = MinZ_V3D}
            Dim doc = var_global.getActiveDocument()
            Using w As New IO.StreamWriter(FileLavoro, False, Text.Encoding.UTF8)
                FileLavoroTHP.ScriviVariabili(w, imp, Nothing)
                FileLavoroTHP.ScriviLayer(w, doc.Layers)
                For Each nome In CampiModello
                    w.WriteLine("[doc:" & nome & "]")
                    RecordTesto.ScriviOggetto(w, "@", GetType(CubeBaseDocument).GetField(nome).GetValue(doc))
                Next
            End Using
        End Sub

    End Class

    Public Class CubePrjTemplateLoader

        ''' <summary>Sets the settings from the template and its layers, line types and reference system into the active document.</summary>
        Public Shared Sub ApriModelloLavoro(FileModello As String, ByRef ScalaPianta As Single, ByRef SpessoriVideo As Boolean, ByRef DMOffSet1 As Single,
                                            ByRef DMOffSet2 As Single, ByRef DMTipoSimb As Short, ByRef DMPrec As Short, ByRef DMSopprimi As Short,
                                            ByRef DMSimb As Single, ByRef DMHText As Single, ByRef DMPosQt As Short, ByRef DMFont As String,
                                            ByRef DMPrefix As String, ByRef DMSuffix As String, ByRef DMTpSimbQt As Short, ByRef DMSimbQt As Single,
                                            ByRef Elevazione As Double, ByRef ModoQuota As Short, ByRef PosFincSez As Short())
            ' A fresh ImpostazioniLavoro supplies the values handed back when the template has no
            ' [variabili] section.
            Dim imp As New ImpostazioniLavoro
            Try
                Dim sez = FileLavoroTHP.LeggiSezioni(FileModello)
                Dim righe As List(Of String) = Nothing
                If sez.TryGetValue("[variabili]", righe) Then FileLavoroTHP.LeggiVariabili(righe, imp, Nothing)
                FileLavoroTHP.LeggiDocumento(sez, var_global.getActiveDocument(), CubePrjTemplateSaver.CampiModello)
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoaderImp.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' On a read error the ByRef arguments come back unchanged.
                Return
            End Try
            ScalaPianta = imp.ScalaPianta : SpessoriVideo = imp.SpessoriVideo : DMOffSet1 = imp.DMOffSet1 : DMOffSet2 = imp.DMOffSet2
            DMTipoSimb = imp.DMTipoSimb : DMPrec = imp.DMPrec : DMSopprimi = imp.DMSopprimi : DMSimb = imp.DMSimb : DMHText = imp.DMHText
            DMPosQt = imp.DMPosQt : DMFont = imp.DMFont : DMPrefix = imp.DMPrefix : DMSuffix = imp.DMSuffix : DMTpSimbQt = imp.DMTpSimbQt
            DMSimbQt = imp.DMSimbQt : Elevazione = imp.Elevazione : ModoQuota = imp.ModoQuota
            ' Copies only as many entries as the shorter array holds: a template with 5 entries
            ' fills a caller array of 3 completely, while a caller array of 8 keeps its last 3
            ' values.
            Array.Copy(imp.PosFincSez, PosFincSez, Math.Min(imp.PosFincSez.Length, PosFincSez.Length))
        End Sub

    End Class

    ''' <summary>
    ''' The preview line of job and block files: "PNG", Chr(1), the Base64 of a PNG thumbnail
    ''' (at most 200 pixels a side). rito's recent-jobs preview splits it in these two fields.
    ''' </summary>
    Friend Module Anteprima

        ''' <summary>
        ''' Scales by f = min(1, 200 / longer side): 800×400 becomes 200×100, 150×90 stays as it is
        ''' since f is 1, and Max(1, …) turns the zero height of 1000×2 into 200×1.
        ''' </summary>
        Friend Function StringaAnteprima(bmp As Bitmap) As String
            If bmp Is Nothing Then Return ""
            Dim f = Math.Min(1.0, 200.0 / Math.Max(bmp.Width, bmp.Height))
            Using t As New Bitmap(bmp, Math.Max(1, CInt(bmp.Width * f)), Math.Max(1, CInt(bmp.Height * f))), m As New IO.MemoryStream
                t.Save(m, Imaging.ImageFormat.Png)
                ' Base64 text never contains Chr(1), so splitting on it yields exactly the two
                ' fields.
                Return "PNG" & Chr(1) & Convert.ToBase64String(m.ToArray())
            End Using
        End Function

    End Module

End Namespace
