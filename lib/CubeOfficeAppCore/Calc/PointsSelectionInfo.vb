Namespace CubeOfficeAppCore

    ''' <summary>What the selected survey points share (rito.AnalizzaSelezionePuntiTopo): a value that differs
    ''' between them is "[xxx]" for texts and -10 for numbers; survey is Nothing unless all share it.</summary>
    Public Class PointsSelectionInfo
        Public NumSel As Integer
        Public IdSel As Integer
        Public NomeFont As String
        Public Simbolo As Short
        Public Descrizione As String
        Public Code As String
        Public Etichetta As String
        Public ColoreSimb As Integer
        Public ColoreTxt As Integer
        Public Layer As Short
        Public HFont As Single
        Public DimSimb As Double
        Public RotSimb As Double
        Public survey As CubeDoc.CubeSurvey

        Public Sub reset()
            NumSel = 0 : IdSel = 0
            NomeFont = "" : Descrizione = "" : Code = "" : Etichetta = ""
            Simbolo = 0 : ColoreSimb = 0 : ColoreTxt = 0 : Layer = 0
            HFont = 0 : DimSimb = 0 : RotSimb = 0
            survey = Nothing
        End Sub
    End Class

End Namespace
