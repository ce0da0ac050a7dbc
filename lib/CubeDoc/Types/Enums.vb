Namespace CubeDoc.Types

    ''' <summary>
    ''' Entity type codes, as Disegno.Tipo stores them and as the code compares them by number:
    '''  0 deleted/none, 1 line, 3 arc (vertex 2 = radius, start, sweep), 4 circle (vertex 2.x = radius),
    '''  5 point, 6 spline, 7 hatch, 8 polyline (Flags 1 closed), 9 3D face (3 vertices), 10 text,
    '''  11 measured line, 12 dimension, 13 measured polyline, 14 elevation label/symbol, 15 leader,
    '''  16 section line. 2 is unused.
    ''' The files spell these many ways: every spelling is an alias of one of the values above, chosen
    ''' from how that file uses it. Names whose kind no file shows (100 and up) match no entity.
    ''' Note: mdl_DisegnaGrafica labels its arc branch POINT and its point branch ELL; POINT is 5 here.
    ''' </summary>
    Public Enum EntityTypeEnum As Short
        Nullo = 0
        Linea = 1
        Arco = 3
        Cerchio = 4
        Punto = 5
        Spline = 6
        Campitura = 7
        Polilinea = 8
        FACCE3D = 9
        Testo = 10
        RigaMisura = 11
        Quotatura = 12
        PolyLineQuote = 13
        QuotaAltimetrica = 14
        Leader = 15
        Sezione = 16
        [Cancellazione] = Nullo
        [eliminato] = Nullo
        [Invalid] = Nullo
        [NOTDEFINED_TYPE] = Nullo
        [pnone] = Nullo
        [ceLine] = Linea
        [Corda] = Linea
        [cube_Linea] = Linea
        [CubeLine] = Linea
        [cubeRETTA] = Linea
        [DIVIDE_LINE_TYPE] = Linea
        [ENT_LIN] = Linea
        [GeoLine] = Linea
        [LINE] = Linea
        [LINE_TYPE] = Linea
        [Linea3D] = Linea
        [LineaConSpessore] = Linea
        [LineEnt] = Linea
        [LineEntType] = Linea
        [Retta] = Linea
        [Segm] = Linea
        [Segment] = Linea
        [SegUtente] = Linea
        [TypeSegmento] = Linea
        [ARC] = Arco
        [ARC_TYPE] = Arco
        [ArcCircleCR] = Arco
        [ArcEnt] = Arco
        [Arco_Da_3_Punti] = Arco
        [Arco_dxf] = Arco
        [ArcoDiCerchio] = Arco
        [ceArc] = Arco
        [cubeARCO] = Arco
        [Ellisse_Arco] = Arco
        [ENT_ARC] = Arco
        [ENT_ARC_ELLIPSE] = Arco
        [MultiArcCircle] = Arco
        [MultiArcCircleCR] = Arco
        [MultiArcCircleSR] = Arco
        [TypeArco] = Arco
        [_cerchio_] = Cerchio
        [Cerchietto] = Cerchio
        [CIRCLE] = Cerchio
        [CIRCLE_TYPE] = Cerchio
        [CircleEnt] = Cerchio
        [CircleEntType] = Cerchio
        [CircleTangent] = Cerchio
        [cube_Circle] = Cerchio
        [cubeCIRCONFERENZA] = Cerchio
        [DE_CIRCLE] = Cerchio
        [ENT_CIRC_FULL] = Cerchio
        [TypeCerchio] = Cerchio
        [CoordinataGPS] = Punto
        [CoordinateTopo] = Punto
        [CUBE_PUNTO] = Punto
        [cubePUNTO] = Punto
        [DE_POINT] = Punto
        [ELL] = Punto
        [ENT_POINT_XYZ] = Punto
        [ENT_PUNTO] = Punto
        [ENT_PUNTO_NOLAY] = Punto
        [MEASURE_POINT_TYPE] = Punto
        [POINT] = Punto
        [Point_3D] = Punto
        [PointEntType] = Punto
        [POINTS3D_TYPE] = Punto
        [Pvertice] = Punto
        [TypePunto] = Punto
        [Clothoid] = Spline
        [cube_Curve_AutoCAD] = Spline
        [CubeSpline] = Spline
        [cubeSPLINEAPPROX] = Spline
        [Curva] = Spline
        [CurveGrafica] = Spline
        [PoligonoBSpline] = Spline
        [PoligonoSpline] = Spline
        [POLY] = Spline
        [SplineEntType] = Spline
        [CampituraEnt] = Campitura
        [CubeHatch] = Campitura
        [DE_SCARPATA] = Campitura
        [HATCH] = Campitura
        [scarpata] = Campitura
        [AreaEntType] = Polilinea
        [BoxEnt] = Polilinea
        [CUBE_POLILINEA] = Polilinea
        [cubeLINEAPOLIGONALE] = Polilinea
        [cubeNPOLIGONO] = Polilinea
        [CubePline] = Polilinea
        [cubePOLIGONO] = Polilinea
        [cubePOLILINEA] = Polilinea
        [cubeRETTANGOLO] = Polilinea
        [DE_AREA] = Polilinea
        [DE_POLI] = Polilinea
        [DE_POLIGON] = Polilinea
        [DE_SPEZZ] = Polilinea
        [DISEGNO_PLINE] = Polilinea
        [Ellipse] = Polilinea
        [EllipseEnt] = Polilinea
        [Ellisse] = Polilinea
        [ENT_POL] = Polilinea
        [ENT_POL_LINE] = Polilinea
        [ENT_POL_LINE3D] = Polilinea
        [ENT_POL_REG] = Polilinea
        [Freehand] = Polilinea
        [FreeLine] = Polilinea
        [GEoPolyline] = Polilinea
        [LINETYPE] = Polilinea
        [parcelArea] = Polilinea
        [PLine] = Polilinea
        [POLIGONO] = Polilinea
        [Poliline] = Polilinea
        [Polilinea3D] = Polilinea
        [PolilineaGrafica] = Polilinea
        [PoliLineEnt] = Polilinea
        [PoliLineEntType] = Polilinea
        [Poline] = Polilinea
        [PoliPropertyType] = Polilinea
        [PolyArcEnt] = Polilinea
        [Polygon] = Polilinea
        [polygonEnt] = Polilinea
        [POLYLINE] = Polilinea
        [POLYLINE2D_TYPE] = Polilinea
        [POLYLINE3D_TYPE] = Polilinea
        [POLYLINE_TYPE] = Polilinea
        [PolyLineArc] = Polilinea
        [PolyLineDotEnt] = Polilinea
        [PolylineNonRegistrata] = Polilinea
        [RECTANGLE] = Polilinea
        [Rettangolo] = Polilinea
        [RettLineEntType] = Polilinea
        [RoundedRectangleEnt] = Polilinea
        [SOLDOPP] = Polilinea
        [Square] = Polilinea
        [SuPolilinea] = Polilinea
        [T_PLINE] = Polilinea
        [TRaCCiaPoLiLiNEa] = Polilinea
        [TraceLineEntType] = Polilinea
        [TypePoligono] = Polilinea
        [TypePolyline] = Polilinea
        [TypeRettangolo] = Polilinea
        [CUBE_SUPERFICIE3D] = FACCE3D
        [ENT_MESH_RECT] = FACCE3D
        [ENT_MESH_TERR] = FACCE3D
        [ENTIT_PIANO32_GRAFICO3D] = FACCE3D
        [Face3DEnt] = FACCE3D
        [FACE_TYPE] = FACCE3D
        [MeshEnt] = FACCE3D
        [SOLIDO] = FACCE3D
        [Superficie] = FACCE3D
        [TINPoly] = FACCE3D
        [Caratt] = Testo
        [CubeDTxtSup] = Testo
        [cubeTESTO] = Testo
        [CubeText] = Testo
        [ENT_TEXT_CHAR] = Testo
        [ENT_TEXT_STR] = Testo
        [ENT_TEXT_STR_NOP] = Testo
        [Etichetta] = Testo
        [EtichettaLibera] = Testo
        [MText] = Testo
        [MTextR] = Testo
        [Multitesto] = Testo
        [Note] = Testo
        [ParagrafoTesto] = Testo
        [SINTESI] = Testo
        [TEST_NOTA_PUNTATA] = Testo
        [TEST_NOTA_SPEZZATA] = Testo
        [testoRTF] = Testo
        [TEXT] = Testo
        [TextEnt] = Testo
        [TextEntityType] = Testo
        [TextEntType] = Testo
        [TextMultiline] = Testo
        [TXT] = Testo
        [TypeTesto] = Testo
        [MEASURE_LINE_TYPE] = RigaMisura
        [MQ] = RigaMisura
        [QUOTE] = RigaMisura
        [QuoteLineEnt] = RigaMisura
        [COTA_MARKED_POINTS] = Quotatura
        [COTA_QUOTATA] = Quotatura
        [cubeQUOTATURA_LINEARE] = Quotatura
        [DIM] = Quotatura
        [Dimension] = Quotatura
        [DIMENSION_LINES_INFOS_TYPE] = Quotatura
        [DIMENSION_MEASURES_TYPE] = Quotatura
        [DimensioneIP] = Quotatura
        [DimensioneVL] = Quotatura
        [DimensionLine] = Quotatura
        [DimensionManager] = Quotatura
        [DimensionText] = Quotatura
        [Quota] = Quotatura
        [Quota_Angolare] = Quotatura
        [QuotaEnt] = Quotatura
        [QuotaTotale] = Quotatura
        [QUOTAX] = Quotatura
        [TEST_QUOTA] = Quotatura
        [cubeQUOTATURA_POLILINEA] = PolyLineQuote
        [QUOTEPOLY] = PolyLineQuote
        [AltimetricSymbol] = QuotaAltimetrica
        [CubeDQuotaElev] = QuotaAltimetrica
        [CubeDQuotaFitt] = QuotaAltimetrica
        [CubeDQuotaRare] = QuotaAltimetrica
        [CubeDQuotaRareOld] = QuotaAltimetrica
        [CubeDTxtQuota] = QuotaAltimetrica
        [CubeDTxtQuotaOld] = QuotaAltimetrica
        [CubeSymbol10] = QuotaAltimetrica
        [CubeSymbol100] = QuotaAltimetrica
        [CubeSymbol1000] = QuotaAltimetrica
        [Quota_Altezza] = QuotaAltimetrica
        [QUOTAALTIM] = QuotaAltimetrica
        [QuotaAltimetricaEnt] = QuotaAltimetrica
        [QUOTAZ] = QuotaAltimetrica
        [Simbolo] = QuotaAltimetrica
        [SYMBOL] = QuotaAltimetrica
        [SymbolAnnotation] = QuotaAltimetrica
        [cubeFRECCIA] = Leader
        [LEAD] = Leader
        [TypeFreccia] = Leader
        [BattutaTopo] = 100
        [BlockEnt] = 101
        [Bussola_Quadrotte] = 102
        [CandelettaSingola] = 103
        [Celerita] = 104
        [Cella] = 105
        [CenterEnt] = 106
        [CP_ENT_MARKER] = 107
        [CP_ENT_NAMEPLATE] = 108
        [DE_ALBERO] = 109
        [DE_BUCAINVAL] = 110
        [DE_COLUMN] = 111
        [DE_EDIFICIO] = 112
        [DE_RECINZIONE] = 113
        [DE_ROCCIA] = 114
        [DE_STRADA] = 115
        [Distacco] = 116
        [GraficoLineare] = 117
        [GrafoArcoRich] = 118
        [GrafoScivRich] = 119
        [imageBimEntType] = 120
        [Inserto] = 121
        [ModelloGrafica] = 122
        [NOTE_PREG] = 123
        [NuvolaEntType] = 124
        [Piano] = 125
        [Profilo] = 126
        [Profilo_Scala] = 127
        [profiloNADirectX] = 128
        [RefNord] = 129
        [Scala_Easy] = 130
        [SPIANAMENTO] = 131
        [Sviluppo] = 132
        [TrattoVario] = 133
    End Enum

    ''' <summary>Object snap modes, the index of rito.Osnap().</summary>
    Public Enum OsnapEnum
        oSnapPuntoPiuVicino = 1
        oSnapPuntoTopo = 2
        oSnapFineLinea = 3
        oSnapCentro = 4
        oSnapQuadrante = 5
        oSnapIntersezioni = 6
        oSnapPerpendicolare = 7
        oSnapProiezione = 8
        oSnapTangente = 9
        oSnapParallelo = 10
        oSnapEstensione = 11
        oSnapNuvola = 12
        oSnapPuntoGriglia = 13
    End Enum

    ''' <summary>The snap found, as DisegnaSimboloSnap draws it (same numbers as OsnapEnum).</summary>
    Public Enum SnapTypeEnum As Short
        noSnap = 0
        PuntoPiuVicino = 1
        PuntoTopografico = 2
        FineLinea = 3
        Centro = 4
        Quadrante = 5
        Intersezione = 6
        Perpendicolare = 7
        Proiezione = 8
        Tangente = 9
        Parallelo = 10
        Estensione = 11
        Nuvola = 12
        PuntoGriglia = 13
    End Enum

    ''' <summary>Grip kinds of a survey point (TipoGrips 101..103).</summary>
    Public Enum SelezioneTypeEnum As Short
        PuntiTopoSel = 101
        PuntiTopoTxt = 102
        PuntiTopoRot = 103
    End Enum

    ''' <summary>rito.SelezioneAttiva flags.</summary>
    Public Enum SelectionTypes As Short
        Selected = 1
    End Enum

    Public Enum ContornoTypeEnum As Short
        CNT_UNDEF = 0
    End Enum

    ''' <summary>Contorno.Tipo: 0 deleted.</summary>
    Public Enum TipoContorno As Short
        Deleted = 0
    End Enum

    ''' <summary>Undo record codes written by the commands.</summary>
    Public Enum UndoCodici As Short
        SelIns_UnisciPolilinee = 140
        ModifCont_PolilineeQuota = 141
    End Enum

    Public Enum FunctionsInterCode As Short
        ModificaStatoContorni = 142
    End Enum

    ''' <summary>Disegno.Flags of a polyline.</summary>
    Public Enum EntFlagsEnum As Short
        openPolyline = 0
        closedPolyline = 1
    End Enum

    ''' <summary>Which unit NumFormat.MyOutFormat appends (its third argument; 0 none).</summary>
    Public Enum ChartFormats As Short
        Unitless = 0
        UnitMisDist = 1
        UnitMisArea = 2
    End Enum

End Namespace
