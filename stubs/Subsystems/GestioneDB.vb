' Stand-in for the GIS database library GestioneDB: the attribute-schema editor (frm_GisAttributes)
' and the record-sheet loader (frm_SelezionaSchede). Not available in this build.
Namespace GestioneDB

    Public Class frm_GisAttributes
        Inherits CubeStubs.StandInForm

        Public GetDataFolder As String

        Public Sub New()
            MyBase.New("Gestione database GIS")
        End Sub
    End Class

    Public Class frm_SelezionaSchede
        Inherits CubeStubs.StandInForm

        Public Sub New()
            MyBase.New("Schede database GIS")
        End Sub
    End Class

End Namespace
