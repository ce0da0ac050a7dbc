Imports CubeDoc.Types

Namespace CubeDoc

    ''' <summary>
    ''' The job's reference system: its parameters only. Partial: the geodesy part adds the
    ''' conversions (ConvertGridToGPSLLH, ConvertGPSLLHToGrid) in its own file.
    ''' </summary>
    Partial Public Class CubeRefSys

        Public Enum RefSysTypeEnum
            CS_DEFAULT_RS = 0
            CS_PREDEF = 1
            refsystypePredefined = CS_PREDEF
            RstGeoAuto = 2
        End Enum

        ''' <summary>Datum: ellipsoid and the 7-parameter shift to WGS84.</summary>
        Public Class DatumParams
            Public AsseA As Double
            Public AsseB As Double
            Public Flat As Double
            Public Ecc As Double
            Public Active_AsseMaggiore As Double
            Public Active_AsseMinore As Double
            Public Tx As Double
            Public Ty As Double
            Public Tz As Double
            Public Rx_arcsec As Double
            Public Ry_arcsec As Double
            Public Rz_arcsec As Double
            Public Fs_ppm As Double
        End Class

        ''' <summary>Map projection: origin, central meridian, false east/north, scale, grid angles.</summary>
        Public Class ProiezioneParams
            Public NomeTrasformazione As String = ""
            Public NumeroProiezione As Integer
            Public Lat0 As Double
            Public Long0 As Double
            Public Meridiano As Double
            Public MeridianoLong As Double
            Public Est0 As Double
            Public Nord0 As Double
            Public FattoreScala As Double = 1
            Public Az As Double
            Public RectG As Double
            Public Pnord As Double
            Public Psud As Double

        End Class

        ''' <summary>A named reference system (country, datum, ellipsoid, projection).</summary>
        Public Class SistemaRiferimento
            Public NomePaese As String = ""
            Public Datum As String = ""
            Public Ellissoide As String = ""
            Public Proiezione As String = ""
            Public ProiezioneCatastoItaliano As String = ""
            Public GrigliatoPaese As String = ""
            Public DatumR As New DatumParams
            Public ProiezioneR As New ProiezioneParams
        End Class

        Public Class RefSysParams
            Public refSysType As RefSysTypeEnum
            Public gps_predef As New SistemaRiferimento

            Public Sub New()
            End Sub

            Public Sub New(t As RefSysTypeEnum)
                refSysType = t
            End Sub

            ''' <summary>Back to an empty predefined system.</summary>
            Public Sub InitPredefinedParams()
                gps_predef = New SistemaRiferimento
            End Sub

            ''' <summary>
            ''' WGS84 / UTM in the zone of (lat, lon) degrees: central meridian zone*6-183, scale 0.9996,
            ''' false east 500000, false north 10000000 in the southern hemisphere. automatic: the type
            ''' becomes RstGeoAuto (the zone follows the data).
            ''' </summary>
            Public Sub EnableAutoZoneUTMWGS84(lat As Double, lon As Double, automatic As Boolean)
                Dim zone = CInt(Math.Floor((lon + 180) / 6)) Mod 60 + 1
                InitPredefinedParams()
                With gps_predef
                    .Datum = "WGS84"
                    .Ellissoide = "WGS84"
                    .Proiezione = "UTM " & zone & If(lat < 0, "S", "N")
                    .DatumR.AsseA = 6378137.0
                    .DatumR.Flat = 1 / 298.257223563
                    .DatumR.AsseB = .DatumR.AsseA * (1 - .DatumR.Flat)
                    .DatumR.Ecc = Math.Sqrt(.DatumR.Flat * (2 - .DatumR.Flat))
                    .DatumR.Active_AsseMaggiore = .DatumR.AsseA
                    .DatumR.Active_AsseMinore = .DatumR.AsseB
                    .ProiezioneR.NumeroProiezione = zone
                    .ProiezioneR.Meridiano = zone * 6 - 183
                    .ProiezioneR.MeridianoLong = .ProiezioneR.Meridiano
                    .ProiezioneR.FattoreScala = 0.9996
                    .ProiezioneR.Est0 = 500000
                    .ProiezioneR.Nord0 = If(lat < 0, 10000000, 0)
                End With
                If automatic Then refSysType = RefSysTypeEnum.RstGeoAuto
            End Sub
        End Class

        Public Params As New RefSysParams

        ''' <summary>The parameters; copy gives an independent copy the caller may edit.</summary>
        Public Function GetRefSysParams(copy As Boolean) As RefSysParams
            If Not copy Then Return Params
            Using m As New IO.MemoryStream
                Dim x As New Xml.Serialization.XmlSerializer(GetType(RefSysParams))
                x.Serialize(m, Params)
                m.Position = 0
                Return CType(x.Deserialize(m), RefSysParams)
            End Using
        End Function

        Public Sub SetRefSysParams(p As RefSysParams)
            Params = p
        End Sub

        ''' <summary>Reads the parameters written by WriteOnFile; False when the file can't be read.</summary>
        Public Function ReadFromFile(path As String) As Boolean
            Try
                Using f = IO.File.OpenRead(path)
                    Params = CType(New Xml.Serialization.XmlSerializer(GetType(RefSysParams)).Deserialize(f), RefSysParams)
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End Function

        Public Sub WriteOnFile(path As String)
            Using f = IO.File.Create(path)
                Dim x As New Xml.Serialization.XmlSerializer(GetType(RefSysParams))
                x.Serialize(f, Params)
            End Using
        End Sub
    End Class

    ''' <summary>The other spelling of CubeRefSys (rito.38).</summary>
    Public Class CubeRefSystem
        Inherits CubeRefSys
    End Class

End Namespace
