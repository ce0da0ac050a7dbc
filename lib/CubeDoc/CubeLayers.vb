Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>The layer table, indexed 1..GetCount. A deleted layer keeps its slot with an empty name.</summary>
    Public Class CubeLayers
        Inherits CubeList(Of Layer)

        ''' <summary>
        ''' Counts from 1 like the table. After the table is cut back it can stay at 1 with no
        ''' layers left, and GetActiveLayer then returns Nothing.
        ''' </summary>
        Public ActiveLayerIndex As Short = 1

        ''' <summary>
        ''' True makes ItemAt, SetItemAt and DeleteAfter read indexes as 1..GetCount, so index i
        ''' maps to Items(i − 1).
        ''' </summary>
        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function LayerByIndex(i As Integer) As Layer
            ' For indexes outside 1..GetCount the list throws ArgumentOutOfRangeException, while
            ' LayerByIndexNoThrow returns Nothing instead.
            Return ItemAt(i)
        End Function

        Public Sub DeleteAllLayersAfterIndex(idx As Integer)
            ' Keeps layers 1..idx: with five layers and idx 3, layers 4 and 5 go.
            DeleteAfter(idx)
            ' Pulls the active index back into the table. Active layer 5 with three layers left
            ' becomes 3, and with none left it becomes 1.
            If ActiveLayerIndex > Items.Count Then ActiveLayerIndex = CShort(Math.Max(Items.Count, 1))
        End Sub

        Public Function LayerByIndexNoThrow(i As Integer) As Layer
            If i < 1 OrElse i > Items.Count Then Return Nothing
            Return ItemAt(i)
        End Function

        ''' <summary>Index of the live layer with this name (case-insensitive), -1 when none (the callers test for a negative index).</summary>
        Public Function LayerIndexByName(nome As String) As Integer
            For i = 0 To Items.Count - 1
                ' Deleted layers are skipped even when their name still matches. i + 1 turns the
                ' list position into the table's 1-based index.
                If Not Items(i).IsDeleted() AndAlso String.Equals(Items(i).Nome, nome, StringComparison.OrdinalIgnoreCase) Then Return i + 1
            Next
            Return -1
        End Function

        Public Function LayerByName(nome As String) As Layer
            ' The -1 returned when no name matches falls outside 1..GetCount, so the result is
            ' Nothing.
            Return LayerByIndexNoThrow(LayerIndexByName(nome))
        End Function

        Public Function LayerExists(nome As String) As Boolean
            ' A found index is at least 1, so a result above zero means the name exists.
            Return LayerIndexByName(nome) > 0
        End Function

        ''' <summary>Appends a visible, unlocked layer with default colour and line type.</summary>
        Public Function AddNewLayer(nome As String) As Layer
            Dim l As New Layer(Me) With {.Nome = nome}
            Items.Add(l)
            Return l
        End Function

        Public Sub AddThisLayer(l As Layer)
            Items.Add(l)
        End Sub

        Public Function GetActiveLayerIndex() As Short
            Return ActiveLayerIndex
        End Function

        Public Sub SetActiveLayerIndex(i As Integer)
            ' CShort throws OverflowException for values outside the Short range.
            ActiveLayerIndex = CShort(i)
        End Sub

        Public Function GetActiveLayer() As Layer
            ' Returns Nothing when the active index is outside 1..GetCount.
            Return LayerByIndexNoThrow(ActiveLayerIndex)
        End Function

        Public Function IsLayerVisible(i As Integer) As Boolean
            Dim l = LayerByIndexNoThrow(i)
            Return l IsNot Nothing AndAlso l.Visibile
        End Function

        Public Sub SetAllVisible(v As Boolean)
            ' Deleted layers are changed as well.
            For Each l In Items
                l.Visibile = v
            Next
        End Sub

        Public Sub SetAllLocked(v As Boolean)
            For Each l In Items
                l.Bloccato = v
            Next
        End Sub

        Public Function Get3DLimits() As coRect3d
            Dim r As coRect3d
            ' No layer adds to the box, so it comes back as SetAllNaNs leaves it.
            r.SetAllNaNs()
            Return r
        End Function
    End Class

    ''' <summary>The line types, indexed 0..GetCount-1.</summary>
    Public Class CubeLineTable
        Inherits CubeList(Of TipoLinea)

        ''' <summary>
        ''' False: line types count from 0, unlike layers.
        ''' </summary>
        Protected Overrides ReadOnly Property Base1 As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>0-based index of the line type with this name, -1 when none.</summary>
        Public Function LineTypeIndexByName(nome As String) As Integer
            ' FindIndex gives the first match or -1. Unlike LayerIndexByName, it makes no deleted
            ' check.
            Return Items.FindIndex(Function(t) String.Equals(t.Nome, nome, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function LineTypeByIndex(i As Integer) As TipoLinea
            Return ItemAt(i)
        End Function

        Public Function AddNewLineType() As TipoLinea
            Dim t As New TipoLinea
            Items.Add(t)
            Return t
        End Function
    End Class

End Namespace
