Namespace CubeDoc

    ''' <summary>
    ''' Storage shared by the document's collections. Items is public so the model can be written
    ''' and read plainly. Base1 tells how the callers index it: True for 1..GetCount, False for 0..GetCount-1.
    ''' </summary>
    Public MustInherit Class CubeList(Of T)
        Public Items As New List(Of T)

        Protected MustOverride ReadOnly Property Base1 As Boolean

        Public Function GetCount() As Integer
            Return Items.Count
        End Function

        Protected Function ItemAt(i As Integer) As T
            Return Items(If(Base1, i - 1, i))
        End Function

        Protected Sub SetItemAt(i As Integer, v As T)
            Items(If(Base1, i - 1, i)) = v
        End Sub

        ''' <summary>Drops every item after index idx (in the callers' numbering): undo of an append.</summary>
        Protected Sub DeleteAfter(idx As Integer)
            Dim keep = If(Base1, idx, idx + 1)
            If keep < 0 Then keep = 0
            If keep < Items.Count Then Items.RemoveRange(keep, Items.Count - keep)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub
    End Class

End Namespace
