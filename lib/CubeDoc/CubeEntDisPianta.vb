Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' The drawing entities of the plan, indexed 1..GetCount. Deleting sets Tipo to 0 and keeps the
    ''' slot, so indices written in undo records stay valid; DeleteAllPointsAfterIndex cuts appended ones.
    ''' </summary>
    Public Class CubeEntDisPianta
        Inherits CubeList(Of Disegno)

        Public LastUID As Long
        Friend Doc As CubeBaseDocument

        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function EntDisPiantaByIndex(i As Integer) As Disegno
            Return ItemAt(i)
        End Function

        ''' <summary>Appends a new entity of type t (of the class that type needs) with a new UID, on the active layer.</summary>
        Public Function AddNewEntityOfType_AutoUID(t As EntityTypeEnum) As Disegno
            Dim d = Disegno.Create(t)
            If Doc IsNot Nothing Then d.Layer = Doc.GetActiveLayerIndex()
            AddExisting(d)
            Return d
        End Function

        ''' <summary>As AddNewEntityOfType_AutoUID; index is the index the caller expects it to get (GetCount + 1).</summary>
        Public Function AddNewEntityOfType(index As Integer, t As EntityTypeEnum) As Disegno
            Return AddNewEntityOfType_AutoUID(t)
        End Function

        Friend Sub AddExisting(d As Disegno)
            LastUID += 1
            d.UID = LastUID
            d.Owner = Me
            Items.Add(d)
        End Sub

        Public Sub DeleteAllPointsAfterIndex(idx As Integer)
            DeleteAfter(idx)
        End Sub

        Public Sub SwapEntities(i As Integer, j As Integer)
            Dim a = ItemAt(i)
            SetItemAt(i, ItemAt(j))
            SetItemAt(j, a)
        End Sub

        ''' <summary>Index of the first selected live entity (0 when none); ent receives it.</summary>
        Public Function GetFirstSelected(ByRef ent As Disegno) As Integer
            Return GetNextSelected(0, ent)
        End Function

        ''' <summary>Index of the next selected live entity after index idx (0 when none).</summary>
        Public Function GetNextSelected(idx As Integer, ByRef ent As Disegno) As Integer
            For i = idx + 1 To Items.Count
                Dim d = Items(i - 1)
                If d.Sel AndAlso Not d.IsDeleted() Then
                    ent = d
                    Return i
                End If
            Next
            ent = Nothing
            Return 0
        End Function

        Public Function CountSelected() As Integer
            Return Items.Where(Function(d) d.Sel AndAlso Not d.IsDeleted()).Count()
        End Function

        Public Sub UnselectAll()
            For Each d In Items
                d.Sel = False
            Next
        End Sub

        ''' <summary>The layers holding at least one entity of type t (onlyLive: skip deleted entities).</summary>
        Public Function GetListOfLayersContainingThisTypeOfEntity(t As EntityTypeEnum, onlyLive As Boolean) As List(Of Short)
            Dim r As New List(Of Short)
            For Each d In Items
                If d.Tipo = t AndAlso Not r.Contains(d.Layer) AndAlso Not (onlyLive AndAlso d.IsDeleted()) Then r.Add(d.Layer)
            Next
            Return r
        End Function

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            r.SetAllNaNs()
            For Each d In Items
                If d.IsDeleted() Then Continue For
                For i = 1 To d.Num
                    If Not d.IsSpecialVertex(i) Then r.Add(d.VertexCoords(i))
                Next
                If d.Tipo = EntityTypeEnum.Cerchio OrElse d.Tipo = EntityTypeEnum.Arco Then
                    Dim c = d.VertexCoords(1), rr = d.VertexCoords(2).x
                    r.Add(c.x - rr, c.y - rr, c.z) : r.Add(c.x + rr, c.y + rr, c.z)
                End If
            Next
            Return r
        End Function
    End Class

End Namespace
