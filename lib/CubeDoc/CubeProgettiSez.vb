Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>A cross-section project and what its sections show.</summary>
    Public Class CubeProgSez
        Public id As Short
        Public Nome As String = ""
        Public Tipo As Short
        Public Aree As Boolean
        Public DistParz As Boolean
        Public DistProg As Boolean
        Public QRosse As Boolean
        Public QProgetto As Boolean
        Public Pend As Boolean
        Public Disliv As Boolean
        Public Deleted As Boolean

        Public Function IsDeleted() As Boolean
            Return Deleted
        End Function
    End Class

    ''' <summary>The section projects, indexed 0..GetCount-1; the active one is named by its id.</summary>
    Public Class CubeProgettiSez
        Inherits CubeList(Of CubeProgSez)

        Public IdProgSezAttivo As Short

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function ProgSezByIndex(i As Integer) As CubeProgSez
            Return ItemAt(i)
        End Function

        Public Function AddNewProgSez() As CubeProgSez
            Dim p As New CubeProgSez
            Items.Add(p)
            Return p
        End Function

        Public Sub SetIdProgSezAttivo(id As Short)
            IdProgSezAttivo = id
        End Sub

        Public Function GetIdProgSezAttivo() As Short
            Return IdProgSezAttivo
        End Function
    End Class

    ''' <summary>A polyline of a section project (terrain or design line of section idSez in project idPrg).</summary>
    Public Class CubePoliProgSez
        Inherits Disegno

        Public TipoProg As Short
        Public idSez As Integer
        Public idPrg As Integer

        Public Function IsSelected() As Boolean
            Return Sel
        End Function

        Public Sub MarkAsSelected(v As Boolean)
            Sel = v
        End Sub
    End Class

    ''' <summary>The section-project polylines, indexed 0..GetCount-1.</summary>
    Public Class CubeEntProgSez
        Inherits CubeList(Of CubePoliProgSez)

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function ProgSezByIndex(i As Integer) As CubePoliProgSez
            Return ItemAt(i)
        End Function

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each p In Items
                For i = 1 To p.Num
                    r.Add(p.VertexCoords(i))
                Next
            Next
            Return r
        End Function
    End Class

    ''' <summary>Which product runs; the module flags are set only by the licence check.</summary>
    Public Module ModuleAppID
        Public Enum appIDEnum
            _cubelink_ = 0
            CubeLink = _cubelink_
            _cubemgr_ = 1
            CubeManager = _cubemgr_
        End Enum

        Public appID As appIDEnum
        Public ManagerKeyType As Integer
        Public ManagerDaysLeft As Integer
        Public ModuleEnabled_P_L1 As Boolean
        Public ModuleEnabled_P_L2 As Boolean
        Public ModuleEnabled_T As Boolean
        Public ModuleEnabled_M As Boolean
        Public ModuleEnabled_F As Boolean

        Public Function isCubeLink() As Boolean
            Return appID = appIDEnum._cubelink_
        End Function

        Public Function isCubeManager() As Boolean
            Return appID = appIDEnum._cubemgr_
        End Function

        Public Function isModuleEnabled_P_L1() As Boolean
            Return ModuleEnabled_P_L1
        End Function

        Public Function isModuleEnabled_P_L2() As Boolean
            Return ModuleEnabled_P_L2
        End Function

        Public Function isModuleEnabled_T() As Boolean
            Return ModuleEnabled_T
        End Function

        Public Function isModuleEnabled_M() As Boolean
            Return ModuleEnabled_M
        End Function

        Public Function isModuleEnabled_F() As Boolean
            Return ModuleEnabled_F
        End Function
    End Module

    ''' <summary>Control points with geographic and local coordinates, for fitting a local system.</summary>
    Public Class GeoPlusLocalsPt
        Public name As String = ""
        Public geo As co3g
        Public loc As co3d
    End Class

    Public Class GeoPlusLocalsPtList
        Inherits CubeList(Of GeoPlusLocalsPt)

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        Public Function AddNewPtAndGetRefToIt() As GeoPlusLocalsPt
            Dim p As New GeoPlusLocalsPt
            Items.Add(p)
            Return p
        End Function
    End Class

    ''' <summary>Other spellings of CubeLayers (rito.CurveLivello, frm_selezionaRaster, frm_CAD3D.PulsantiVista3D). Each inherits the
    ''' one before and the document holds the last, so a cast to any of them holds.</summary>
    Public Class CubeDocumentLayers
        Inherits CubeLayers
    End Class

    Public Class CubeEntLayerM
        Inherits CubeDocumentLayers
    End Class

    Public Class CubeGeoLayer
        Inherits CubeEntLayerM
    End Class

    ''' <summary>The other spelling of CubeLineTable (frm_CAD3D.Snap3D).</summary>
    Public Class CubeEntLineTableList
        Inherits CubeLineTable
    End Class

    ''' <summary>The spelling of CubeLineTable in frm_CAD3D.EvidenziaSelezione3D; the document holds this class.</summary>
    Public Class CubeTabStyleLT
        Inherits CubeEntLineTableList
    End Class

End Namespace
