' Stand-in for the GPS post-processing library Postprocessing: RINEX input (frm_inputRinex),
' stop-and-go and kinematic post-processing (frm_postprocessing), GPS network adjustment
' (frm_reteGPS), base selection and monitoring projects (frm_selezioneBasi) and RINEX point marking
' (frm_marcaturaFileRinex). No GNSS processing exists in this build: each dialog says so and closes
' with Cancel. The fields are the ones the callers fill before and read after the dialog.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeStubs

Namespace Postprocessing

    Public Class frm_inputRinex
        Inherits StandInForm

        Public CreatedSurvey As CubeSurvey

        Public Sub New(ByVal impostazioni As System.Configuration.ApplicationSettingsBase)
            MyBase.New("Importazione RINEX")
        End Sub
    End Class

    Public Class frm_postprocessing
        Inherits StandInForm

        Public Enum WhatToProcessEnum
            STOPANDGO_POINTS_ONLY
            KINEMATIC_POINTS_ONLY
        End Enum

        Public Enum pp_valid_flag_enum
            NO_ERROR = 0
        End Enum

        Public Class pp
            Public Libretto As String
            Public Nome As String
            Public gpsStartTime As CubeGPSTime
            Public gpsEndTime As CubeGPSTime
            Public Geocentrica As co3d
            Public Measured As co3g
            Public MeasCoord As co3d
            Public Hp As Double
            Public CentroFase_of_rover As Double
            Public Stato As String
            Public _Valido As pp_valid_flag_enum
            Public Corrected As co3g
            Public NewCoordinates As co3d
            Public NuovoStato As String
            Public NuoviSat As Integer
            Public StDevN As Double
            Public StDevE As Double
            Public StDevQ As Double
            Public CovXX As Double
            Public CovXY As Double
            Public CovXZ As Double
            Public CovYY As Double
            Public CovYZ As Double
            Public CovZZ As Double
        End Class

        Public Structure OccupazioneStazione
            Public Nome As String
            Public gpsStartTime As CubeGPSTime
            Public gpsEndTime As CubeGPSTime
            Public Tipo As Integer
        End Structure

        Public Class PuntoCinematico
            Public gridCoords As co3d
        End Class

        Public Class CoordinateBase
            Public PosizioneECEF As co3d
            Public AltezzaAntenna As Double

            Public Function GetActualPosAtGroundAsECEF() As co3d
                Return PosizioneECEF
            End Function

            Public Function GetAntennaHeight() As Double
                Return AltezzaAntenna
            End Function
        End Class

        Public ReadOnly DataGridViewPunti As DataGridView = Griglia(8)
        Public NomiLibretti() As String
        Public PostProcessPoint() As pp
        Public ContaBarraOccupazione As Integer
        Public BarraOccupazione() As OccupazioneStazione
        Public gpsTimeMin As CubeGPSTime
        Public gpsTimeMax As CubeGPSTime
        Public ProgettoPostprocessamento As String
        Public CartellaLavoroAttuale As String
        Public ThpTempDir As String
        Public cpGPS As CaratteristichePuntiGPS.CaratteristichePuntiGPSData
        Public SostituirePuntiGPS As Boolean
        Public NuovoLibrettoGPS As String
        Public EstensioneNomi As String
        Public NomeBase As String
        Public BCoordsInfo As CoordinateBase
        Public importKinePoly As Boolean
        Public importKinePolyandPts As Boolean
        Public importKinePoints As Boolean
        Public ReadOnly kinematicPoints As New List(Of PuntoCinematico)
        Public newKinePtName As String

        Public Sub New(ByVal documento As CubeDocument, ByVal cosa As WhatToProcessEnum)
            MyBase.New("Post-processamento GPS")
            Controls.Add(DataGridViewPunti)
        End Sub
    End Class

    Public Class frm_reteGPS
        Inherits StandInForm

        Public Structure Direzione
            Public Nome1 As String
            Public Nome2 As String
            Public FileOrigine1 As String
            Public FileOrigine1_completo As String
            Public FileOrigine2 As String
            Public FileOrigine2_completo As String
            Public Tipo1 As Integer
            Public Tipo2 As Integer
            Public Pos1 As co3d
            Public Pos2 As co3d
            Public DPos As co3d
            Public Sqm As co3d
            Public CovXX As Double
            Public CovXY As Double
            Public CovXZ As Double
            Public CovYY As Double
            Public CovYZ As Double
            Public CovZZ As Double
            Public TempoInizio1 As String
            Public TempoFine1 As String
            Public TempoInizio2 As String
            Public TempoFine2 As String
        End Structure

        Public Structure PuntoCalcolo
            Public Nome As String
            Public Pos As co3d
            Public Geocentrica As co3d
            Public SQM As co3d
            Public Valido As Integer
            Public Tipo As Integer
            Public CovXX As Double
            Public CovXY As Double
            Public CovXZ As Double
            Public CovYY As Double
            Public CovYZ As Double
            Public CovZZ As Double
        End Structure

        Public Structure Ellisse
            Public Pos As co3d
            Public AsseMaggiore As Double
            Public AsseMinore As Double
            Public Azimut As Double
        End Structure

        Public ReadOnly DataGridViewListaPunti As DataGridView = Griglia(9)
        Public ReadOnly DataGridViewDirezioni As DataGridView = Griglia(13)
        Public ReadOnly DataGridViewProgetto As DataGridView = Griglia(6)
        Public NomeLibretto As String
        Public NoCombo As Boolean
        Public NuovoProgetto As Boolean
        Public Annulla As Boolean = True ' the stand-in always cancels
        Public CtDirezioni As Integer
        Public Direzioni() As Direzione
        Public CtPuntiCalcolo As Integer
        Public PuntiCalcolo() As PuntoCalcolo
        Public ctPuntiTotali As Integer
        Public ctEllisse As Integer
        Public EllisseErrore() As Ellisse
        Public cpGPS As CaratteristichePuntiGPS.CaratteristichePuntiGPSData
        Public cpEll As CaratteristichePuntiGPS.CaratteristicheEllisseData

        Public Sub New()
            MyBase.New("Calcolo rete GPS")
            Controls.Add(DataGridViewListaPunti)
            Controls.Add(DataGridViewDirezioni)
            Controls.Add(DataGridViewProgetto)
        End Sub
    End Class

    Public Class frm_selezioneBasi
        Inherits StandInForm

        Public Structure FileOsservazioni
            Public NomeBase As String
            Public FileOsservazioneBase As String
            Public TipoOsservazioneBase As Integer
            Public NumFileBaseline As Integer
            Public Nomebaseline() As String
            Public fileOsservazioneBaseLine() As String
            Public TipoOsservazioneBaseLine() As Integer
        End Structure

        Public DaDoveVengo As Integer
        Public Memorizza_e_basta As Boolean
        Public ListaFileOsservazioni() As FileOsservazioni

        Public Sub New()
            MyBase.New("Selezione basi GPS")
        End Sub
    End Class

    Public Class frm_marcaturaFileRinex
        Inherits StandInForm

        Public Structure PuntoMarcato
            Public NomePunto As String
            Public Attivo As Integer
            Public HAntenna As Double
            Public Geocentriche As co3d
            Public StartWeek As Short
            Public StartSecondi As Double
            Public EndWeek As Short
            Public EndSecondi As Double
        End Structure

        Public ReadOnly DataGridViewListaPunti As DataGridView = Griglia(8)
        Public MarcaPunto() As PuntoMarcato

        Public Sub New()
            MyBase.New("Marcatura file RINEX")
            Controls.Add(DataGridViewListaPunti)
        End Sub
    End Class

End Namespace
