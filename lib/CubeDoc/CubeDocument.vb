Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>The survey and drawing data of one job: every collection the views and commands work on.</summary>
    ''' <remarks>Where the files spell a collection type two ways, the collection is created as the
    ''' alias class that inherits the real one, so both spellings hold it.</remarks>
    Public Class CubeBaseDocument
        Public Layers As CubeLayers = New CubeGeoLayer
        Public LineTable As CubeLineTable = New CubeTabStyleLT
        Public PuntiTopo As CubePuntiTopo = New CubeEntPuntiTopo
        Public EntDisPianta As New CubeEntDisPianta
        Public Contorni As New CubeContorni
        Public EntRaster As New CubeEntRaster
        Public Fieldbook As New CubeFieldbook
        Public RefSys As CubeRefSys = New CubeRefSystem
        Public DEMs As New CubeDEMs
        Public PointClouds As New CubePointClouds
        Public MappeTerreno As New CubeMappeTerreno
        Public ProgettiSez As New CubeProgettiSez
        Public EntProgSez As New CubeEntProgSez
        Public PianiDiCalcolo As CubePianiDiCalcolo = New CubePianiCalcolo

        ''' <summary>True while a project file is being read into the document.</summary>
        Public Loading As Boolean

        ''' <summary>
        ''' These back-references let outlines, images and entities take the active layer when they
        ''' are added, and let surveys reach the survey points through Fieldbook.Doc. A collection
        ''' whose Doc is Nothing skips those steps.
        ''' </summary>
        Public Sub New()
            PuntiTopo.Doc = Me
            EntDisPianta.Doc = Me
            Fieldbook.Doc = Me
            Contorni.Doc = Me
            PointClouds.Doc = Me
            EntRaster.Doc = Me
        End Sub

        Public Function GetLayers() As CubeLayers
            Return Layers
        End Function

        Public Function GetLineTable() As CubeLineTable
            Return LineTable
        End Function

        Public Function GetPuntiTopo() As CubePuntiTopo
            Return PuntiTopo
        End Function

        Public Function GetEntDisPianta() As CubeEntDisPianta
            Return EntDisPianta
        End Function

        Public Function GetContorni() As CubeContorni
            Return Contorni
        End Function

        Public Function GetEntRaster() As CubeEntRaster
            Return EntRaster
        End Function

        Public Function GetFieldbook() As CubeFieldbook
            Return Fieldbook
        End Function

        Public Function GetRefSys() As CubeRefSys
            Return RefSys
        End Function

        Public Function GetDEMs() As CubeDEMs
            Return DEMs
        End Function

        Public Function GetPointClouds() As CubePointClouds
            Return PointClouds
        End Function

        Public Function GetMappeTerreno() As CubeMappeTerreno
            Return MappeTerreno
        End Function

        Public Function GetProgSez() As CubeProgettiSez
            Return ProgettiSez
        End Function

        Public Function GetEntProgSez() As CubeEntProgSez
            Return EntProgSez
        End Function

        Public Function GetPianiDiCalcolo() As CubePianiDiCalcolo
            Return PianiDiCalcolo
        End Function

        Public Function IsLoading() As Boolean
            Return Loading
        End Function

        Public Function GetActiveLayerIndex() As Short
            Return Layers.GetActiveLayerIndex()
        End Function

        Public Sub SetActiveLayerIndex(idx As Integer)
            Layers.SetActiveLayerIndex(idx)
        End Sub

        ''' <summary>No points, entities, outlines, images, surveys, DEMs, clouds or terrain maps.</summary>
        Public Function IsEmpty() As Boolean
            ' Surveys are counted, not stations, so a single empty survey makes the document
            ' non-empty. Layers, line styles, the reference system, section projects and
            ' calculation planes are not checked.
            Return PuntiTopo.GetCount = 0 AndAlso EntDisPianta.GetCount = 0 AndAlso Contorni.GetCount = 0 AndAlso
                EntRaster.GetCount = 0 AndAlso Fieldbook.GetSurveyCount = 0 AndAlso DEMs.GetCount = 0 AndAlso
                PointClouds.GetCount = 0 AndAlso MappeTerreno.GetCount = 0
        End Function

        ''' <summary>The box around points, entities, outlines and images (NaN when there is none).</summary>
        Public Function Get3DLimits() As coRect3d
            ' Starts all NaN and merges the box of each collection. DEMs and point clouds take no
            ' part, so the result can stay NaN even when IsEmpty is false.
            Dim r As coRect3d
            r.SetAllNaNs()
            r.Add(PuntiTopo.Get3DLimits())
            r.Add(EntDisPianta.Get3DLimits())
            r.Add(Contorni.Get3DLimits())
            r.Add(EntRaster.Get3DLimits())
            Return r
        End Function
    End Class

    Public Class CubeDocument
        Inherits CubeBaseDocument

        Public Class CreateCubeDocumentOptions
            ''' <summary>Create layer "0" (index 1) and make it active.</summary>
            Public createLayer0 As Boolean
        End Class

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A Nothing options object is accepted and gives the same document as New().
        ''' </summary>
        Public Sub New(options As CreateCubeDocumentOptions)
            If options IsNot Nothing AndAlso options.createLayer0 Then
                ' Index 1 is where the option's summary places layer "0"; if Layers already held
                ' layers, index 1 would name a different one.
                Layers.AddNewLayer("0")
                Layers.SetActiveLayerIndex(1)
            End If
        End Sub
    End Class

End Namespace
