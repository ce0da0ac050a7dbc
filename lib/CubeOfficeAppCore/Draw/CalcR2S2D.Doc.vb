Imports CubeDoc.Types

Namespace CubeOfficeAppCore

    Partial Public Class CalcR2S2D

        ''' <summary>
        ''' Both overloads unpack into the Double version, which sorts each axis, so the two corners
        ''' may come in either order.
        ''' </summary>
        Public Sub SetDwgRealBounds(ByVal pMin As co2d, ByVal pMax As co2d)
            SetDwgRealBounds(pMin.x, pMin.y, pMax.x, pMax.y)
        End Sub

        Public Sub SetDwgRealBounds(ByVal r As coRect2d)
            SetDwgRealBounds(r.min.x, r.min.y, r.max.x, r.max.y)
        End Sub

        Public Sub SetViewportBounds(ByVal r As coRect2d)
            SetViewportBounds(r.min.x, r.min.y, r.max.x, r.max.y)
        End Sub

        ''' <summary>
        ''' Only grows the extents to take in p; it never shrinks them.
        ''' </summary>
        Public Sub IncludeInDwgBounds(ByVal p As co2d)
            IncludeInDwgBounds(p.x, p.y)
        End Sub

        ''' <summary>
        ''' A point on an edge counts as inside.
        ''' </summary>
        Public Function IsInVwpBounds(ByVal p As co2d) As Boolean
            Return IsInVwpBounds(p.x, p.y)
        End Function

        Public Sub IncludeInVwpBounds(ByVal p As co2d)
            IncludeInVwpBounds(p.x, p.y)
        End Sub

    End Class

End Namespace
