Imports CubeDoc.Types

Namespace CubeDoc

    ' A point cloud of the document (CubePointClouds.AddNewPointCloudPCL builds it from a loaded
    ' StxPointCloud). Caricata tells whether its points are in memory.
    Public Class CubePointCloudBase

        Public Structure PtcPoint
            Public coords As co3d
        End Structure

        Public Nome As String
        Public FileName As String
        Public Layer As Integer
        Public Caricata As Boolean

        ''' <summary>
        ''' Given at construction; while it is Nothing, Caricata is False.
        ''' </summary>
        Private ReadOnly mNuvola As CubePCLCoreInterop.StxPointCloud

        Public Sub New(ByVal nome As String, ByVal fileName As String, ByVal nuvola As CubePCLCoreInterop.StxPointCloud)
            Me.Nome = nome
            Me.FileName = fileName
            mNuvola = nuvola
            ' Caricata is True exactly when a cloud was passed in.
            Caricata = nuvola IsNot Nothing
        End Sub

        Public Function GetNumP() As Integer
            ' An unloaded cloud counts as having 0 points, so Get3DLimits returns False without
            ' reaching mNuvola.
            Return If(Caricata, mNuvola.GetNumP(), 0)
        End Function

        Public Sub GetPoint_Base0(ByVal indice As Integer, ByRef punto As PtcPoint)
            ' The cloud writes the three coordinates straight into punto's fields through ByRef
            ' arguments. Indexes run from 0 to GetNumP − 1.
            mNuvola.GetPoint_Base0(indice, punto.coords.x, punto.coords.y, punto.coords.z)
        End Sub

        ' False when the cloud is not loaded or has no points.
        Public Function Get3DLimits(ByRef limiti As coRect3d) As Boolean
            Dim n As Integer = GetNumP()
            If n = 0 Then Return False
            Dim p As PtcPoint
            ' The box starts at the first point, so it needs no sentinel values, and a single
            ' point gives min equal to max.
            GetPoint_Base0(0, p)
            limiti.min = p.coords
            limiti.max = p.coords
            ' Each later point widens the box axis by axis: points (1,5,0) and (3,2,4) give min
            ' (1,2,0) and max (3,5,4).
            For i As Integer = 1 To n - 1
                GetPoint_Base0(i, p)
                limiti.min.x = Math.Min(limiti.min.x, p.coords.x) : limiti.max.x = Math.Max(limiti.max.x, p.coords.x)
                limiti.min.y = Math.Min(limiti.min.y, p.coords.y) : limiti.max.y = Math.Max(limiti.max.y, p.coords.y)
                limiti.min.z = Math.Min(limiti.min.z, p.coords.z) : limiti.max.z = Math.Max(limiti.max.z, p.coords.z)
            Next
            Return True
        End Function

    End Class

End Namespace
