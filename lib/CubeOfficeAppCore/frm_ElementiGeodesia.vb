Namespace CubeOfficeAppCore

    ''' <summary>Lists the GPS points of the job with their WGS84 latitude, longitude and height.</summary>
    Public Class frm_ElementiGeodesia
        Inherits Form

        Public LineeGrigliaGeografiche As Integer
        Public DataGridViewGeografiche As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Public lbl_tipoPunti As New Label With {.Dock = DockStyle.Top, .Height = 24}

        Public Sub New()
            Text = "Elementi geodetici"
            Size = New Size(760, 480)
            For Each h In {"N°", "Punto", "Latitudine", "Longitudine", "Altezza ellissoidica", "Codice"}
                ' Each header text is also the column's name, so cells can be reached as
                ' Cells("Punto").
                DataGridViewGeografiche.Columns.Add(h, h)
            Next
            Controls.Add(DataGridViewGeografiche)
            ' Docking starts from the last added control, so the label takes the top strip and the
            ' grid fills what is left.
            Controls.Add(lbl_tipoPunti)
        End Sub
    End Class

End Namespace
