Namespace CubeDoc.Types

    ''' <summary>
    ''' Entity type codes, as Disegno.Tipo stores them and as the code compares them by number:
    '''  0 deleted/none, 1 line, 3 circle (vertex 2.x = radius), 4 arc (vertex 2 = radius, start, sweep),
    '''  5 point, 6 spline, 7 hatch, 8 polyline (Flags 1 closed), 9 3D face (3 vertices), 10 text,
    '''  11 measured line, 12 dimension, 13 measured polyline, 14 elevation label/symbol, 15 leader,
    '''  16 section line. 2 is unused.
    ''' (This numbering is what mdl_DisegnaGrafica, EvidenziaSelezione, frm_CAD2D.LimitiEvidenzia and frm_CAD3D.DisegnaGrafica3D draw.)
    ''' Each file names these numbers its own way, and one name can mean different numbers in two
    ''' files. Every name is an alias of one number: the number most files' code gives it (read from
    ''' what each branch does with the vertices); where another file uses the name for another
    ''' number, that file needs its label mended. Names no file's code places are 100 and up.
    ''' </summary>
    Public Enum EntityTypeEnum As Short
        ''' <summary>
        ''' Disegno.IsDeleted compares Tipo with 0. CloneExNoAddToEntityList reads a newType of 0 as
        ''' "keep the source type", so passing this value or any alias of it never produces a
        ''' deleted clone.
        ''' </summary>
        Nullo = 0
        Linea = 1
        ''' <summary>
        ''' For this type and for 4 and 10, IsSpecialVertex marks vertex 2 as a parameter, so
        ''' TranslateVertices leaves it alone. With a radius of 5 in vertex 2.x, a move by (10, 0,
        ''' 0) shifts vertex 1 and the radius stays 5.
        ''' </summary>
        Cerchio = 3
        Arco = 4
        Punto = 5
        Spline = 6
        ''' <summary>
        ''' Disegno.Create builds a HatchEntity for this number. Cloning it gives the copy new
        ''' HatchLine objects with the same ends, so later edits to one hatch's fill lines do not
        ''' change the other's.
        ''' </summary>
        Campitura = 7
        ''' <summary>
        ''' Disegno.Create builds a PolylineEntity for this number. Its IsClosed is true only when
        ''' Flags equals 1, while createPointsfromEntity treats any non-zero Flags as closed once
        ''' there are more than two vertices.
        ''' </summary>
        Polilinea = 8
        ''' <summary>
        ''' AreaFaccia3D reads only vertices 1 to 3. For (0,0,0), (4,0,0), (0,3,0) the plan sum is
        ''' -6, signed by winding, and Heron's formula gives a real area of 6 from the sides 4, 5
        ''' and 3.
        ''' </summary>
        FACCE3D = 9
        ''' <summary>
        ''' Disegno.Create builds a TextEntity. Vertex 2 holds height, rotation and opacity, and
        ''' vertex 0 holds the measured box that RettangoloTesto turns into corners.
        ''' </summary>
        Testo = 10
        RigaMisura = 11
        Quotatura = 12
        PolyLineQuote = 13
        ''' <summary>
        ''' Disegno.Create builds a ZDimensionEntity. IsSpecialVertex has no case for 14, so a move
        ''' shifts vertex 2, the labelled point, together with the other vertices.
        ''' </summary>
        QuotaAltimetrica = 14
        Leader = 15
        Sezione = 16
        ''' <summary>
        ''' From here on every name only repeats one of the numbers above. Values are what Disegno
        ''' stores and compares. For a value with several names, .NET's Enum.ToString and GetName
        ''' may return any of them, so a name read back from a value need not be the one that was
        ''' written.
        ''' </summary>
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
        [DE_SPEZZ] = Linea
        [ENT_LIN] = Linea
        [ENT_POL_LINE] = Linea
        [GeoLine] = Linea
        [LINE] = Linea
        [LINE_TYPE] = Linea
        [LineEnt] = Linea
        [LineEntType] = Linea
        [Retta] = Linea
        [Segm] = Linea
        [Segment] = Linea
        [SPIANAMENTO] = Linea
        [T_PLINE] = Linea
        [TypeSegmento] = Linea
        [CenterEnt] = Cerchio
        [Cerchietto] = Cerchio
        [CIRCLE] = Cerchio
        [CircleEnt] = Cerchio
        [CircleEntType] = Cerchio
        [CircleTangent] = Cerchio
        [cube_Circle] = Cerchio
        [cubeCIRCONFERENZA] = Cerchio
        [CubeDTxtQuotaOld] = Cerchio
        [DE_CIRCLE] = Cerchio
        [Ellipse] = Cerchio
        [Ellisse] = Cerchio
        [ENT_CIRC_FULL] = Cerchio
        [MEASURE_POINT_TYPE] = Cerchio
        [TypeCerchio] = Cerchio
        [_cerchio_] = Arco
        [ARC] = Arco
        [ARC_TYPE] = Arco
        [ArcCircleCR] = Arco
        [ArcEnt] = Arco
        [Arco_Da_3_Punti] = Arco
        [ceArc] = Arco
        [cubeARCO] = Arco
        [CubeDTxtQuota] = Arco
        [DE_COLUMN] = Arco
        [EllipseEnt] = Arco
        [Ellisse_Arco] = Arco
        [ENT_ARC] = Arco
        [ENT_ARC_ELLIPSE] = Arco
        [MultiArcCircle] = Arco
        [MultiArcCircleCR] = Arco
        [MultiArcCircleSR] = Arco
        [TypeArco] = Arco
        [ArcoDiCerchio] = Punto
        [BlockEnt] = Punto
        [CIRCLE_TYPE] = Punto
        [CUBE_PUNTO] = Punto
        [CubeDTxtSup] = Punto
        [cubePUNTO] = Punto
        [DE_POINT] = Punto
        [ELL] = Punto
        [POINT] = Punto
        [Point_3D] = Punto
        [PointEntType] = Punto
        [TextEnt] = Punto
        [TypePunto] = Punto
        [Caratt] = Spline
        [Celerita] = Spline
        [Clothoid] = Spline
        [CubeDQuotaRareOld] = Spline
        [CubeSpline] = Spline
        [cubeSPLINEAPPROX] = Spline
        [Curva] = Spline
        [CurveGrafica] = Spline
        [DE_BUCAINVAL] = Spline
        [ENT_TEXT_CHAR] = Spline
        [FreeLine] = Spline
        [ParagrafoTesto] = Spline
        [POLY] = Spline
        [POLYLINE2D_TYPE] = Spline
        [Quota_Altezza] = Spline
        [RoundedRectangleEnt] = Spline
        [SplineEntType] = Spline
        [Sviluppo] = Spline
        [AreaEntType] = Campitura
        [Cella] = Campitura
        [CP_ENT_MARKER] = Campitura
        [CubeHatch] = Campitura
        [DE_SCARPATA] = Campitura
        [ENT_POL_REG] = Campitura
        [HATCH] = Campitura
        [PoliLineEnt] = Campitura
        [PolyLineDotEnt] = Campitura
        [scarpata] = Campitura
        [CoordinateTopo] = Polilinea
        [cube_Curve_AutoCAD] = Polilinea
        [CUBE_POLILINEA] = Polilinea
        [cubeLINEAPOLIGONALE] = Polilinea
        [cubeNPOLIGONO] = Polilinea
        [CubePline] = Polilinea
        [cubePOLIGONO] = Polilinea
        [cubePOLILINEA] = Polilinea
        [cubeRETTANGOLO] = Polilinea
        [CubeSymbol10] = Polilinea
        [DE_POLI] = Polilinea
        [DIMENSION_LINES_INFOS_TYPE] = Polilinea
        [DIMENSION_MEASURES_TYPE] = Polilinea
        [DISEGNO_PLINE] = Polilinea
        [ENT_POL] = Polilinea
        [ENT_PUNTO] = Polilinea
        [ENT_PUNTO_NOLAY] = Polilinea
        [ENT_TEXT_STR_NOP] = Polilinea
        [Etichetta] = Polilinea
        [Freehand] = Polilinea
        [GEoPolyline] = Polilinea
        [LINETYPE] = Polilinea
        [PLine] = Polilinea
        [POLIGONO] = Polilinea
        [Poliline] = Polilinea
        [Polilinea3D] = Polilinea
        [PolilineaGrafica] = Polilinea
        [PoliLineEntType] = Polilinea
        [Poline] = Polilinea
        [PolyArcEnt] = Polilinea
        [Polygon] = Polilinea
        [POLYLINE] = Polilinea
        [POLYLINE_TYPE] = Polilinea
        [PolylineNonRegistrata] = Polilinea
        [SegUtente] = Polilinea
        [SOLDOPP] = Polilinea
        [Square] = Polilinea
        [TRaCCiaPoLiLiNEa] = Polilinea
        [TypePoligono] = Polilinea
        [TypePolyline] = Polilinea
        [CUBE_SUPERFICIE3D] = FACCE3D
        [CubeSymbol100] = FACCE3D
        [DE_POLIGON] = FACCE3D
        [ENT_MESH_RECT] = FACCE3D
        [ENTIT_PIANO32_GRAFICO3D] = FACCE3D
        [EtichettaLibera] = FACCE3D
        [Face3DEnt] = FACCE3D
        [FACE_TYPE] = FACCE3D
        [MeshEnt] = FACCE3D
        [Piano] = FACCE3D
        [polygonEnt] = FACCE3D
        [Pvertice] = FACCE3D
        [RECTANGLE] = FACCE3D
        [Rettangolo] = FACCE3D
        [SOLIDO] = FACCE3D
        [Superficie] = FACCE3D
        [TextEntType] = FACCE3D
        [TINPoly] = FACCE3D
        [TypeRettangolo] = FACCE3D
        [CandelettaSingola] = Testo
        [CP_ENT_NAMEPLATE] = Testo
        [cubeTESTO] = Testo
        [CubeText] = Testo
        [DE_EDIFICIO] = Testo
        [Inserto] = Testo
        [Multitesto] = Testo
        [Note] = Testo
        [QUOTAX] = Testo
        [TEST_QUOTA] = Testo
        [TEXT] = Testo
        [TextEntityType] = Testo
        [TextMultiline] = Testo
        [TXT] = Testo
        [TypeTesto] = Testo
        [CubeSymbol1000] = RigaMisura
        [DE_AREA] = RigaMisura
        [DimensioneIP] = RigaMisura
        [DimensionManager] = RigaMisura
        [ENT_POL_LINE3D] = RigaMisura
        [Linea3D] = RigaMisura
        [LineaConSpessore] = RigaMisura
        [MEASURE_LINE_TYPE] = RigaMisura
        [MQ] = RigaMisura
        [MText] = RigaMisura
        [MTextR] = RigaMisura
        [NOTE_PREG] = RigaMisura
        [QuotaTotale] = RigaMisura
        [QUOTE] = RigaMisura
        [QuoteLineEnt] = RigaMisura
        [TEST_NOTA_PUNTATA] = RigaMisura
        [TraceLineEntType] = RigaMisura
        [TypeFreccia] = RigaMisura
        [Arco_dxf] = Quotatura
        [Bussola_Quadrotte] = Quotatura
        [cubeQUOTATURA_LINEARE] = Quotatura
        [DE_STRADA] = Quotatura
        [DIM] = Quotatura
        [Dimension] = Quotatura
        [DimensionLine] = Quotatura
        [DimensionText] = Quotatura
        [ENT_MESH_TERR] = Quotatura
        [GraficoLineare] = Quotatura
        [POINTS3D_TYPE] = Quotatura
        [Profilo] = Quotatura
        [Quota] = Quotatura
        [QuotaEnt] = Quotatura
        [QUOTAZ] = Quotatura
        [RefNord] = Quotatura
        [SuPolilinea] = Quotatura
        [testoRTF] = Quotatura
        [BattutaTopo] = PolyLineQuote
        [CampituraEnt] = PolyLineQuote
        [CubeDQuotaRare] = PolyLineQuote
        [cubeQUOTATURA_POLILINEA] = PolyLineQuote
        [DE_RECINZIONE] = PolyLineQuote
        [DimensioneVL] = PolyLineQuote
        [Distacco] = PolyLineQuote
        [ENT_TEXT_STR] = PolyLineQuote
        [GrafoArcoRich] = PolyLineQuote
        [PoligonoSpline] = PolyLineQuote
        [POLYLINE3D_TYPE] = PolyLineQuote
        [Quota_Angolare] = PolyLineQuote
        [QUOTEPOLY] = PolyLineQuote
        [RettLineEntType] = PolyLineQuote
        [Scala_Easy] = PolyLineQuote
        [SINTESI] = PolyLineQuote
        [TEST_NOTA_SPEZZATA] = PolyLineQuote
        [TrattoVario] = PolyLineQuote
        [AltimetricSymbol] = QuotaAltimetrica
        [D_Quota] = QuotaAltimetrica
        [CoordinataGPS] = QuotaAltimetrica
        [COTA_MARKED_POINTS] = QuotaAltimetrica
        [CubeDQuotaElev] = QuotaAltimetrica
        [DE_ROCCIA] = QuotaAltimetrica
        [QUOTAALTIM] = QuotaAltimetrica
        [QuotaAltimetricaEnt] = QuotaAltimetrica
        [Simbolo] = QuotaAltimetrica
        [SYMBOL] = QuotaAltimetrica
        [BoxEnt] = Leader
        [COTA_QUOTATA] = Leader
        [CubeDQuotaFitt] = Leader
        [cubeFRECCIA] = Leader
        [DE_ALBERO] = Leader
        [DIVIDE_LINE_TYPE] = Leader
        [ENT_POINT_XYZ] = Leader
        [GrafoScivRich] = Leader
        [LEAD] = Leader
        [parcelArea] = Leader
        [PoligonoBSpline] = Leader
        [PoliPropertyType] = Leader
        [PolyLineArc] = Leader
        [Profilo_Scala] = Leader
        [SymbolAnnotation] = Leader
        ''' <summary>
        ''' No case of Disegno.Create handles 100, 102 or 103. Entities of these types are plain
        ''' Disegno objects, and only their vertex 0 counts as special.
        ''' </summary>
        [imageBimEntType] = 100
        ''' <summary>
        ''' This alias and CTRIANG share the 3D face number and so get the same three-vertex
        ''' handling.
        ''' </summary>
        [ModelloGrafica] = FACCE3D
        [NuvolaEntType] = 102
        [profiloNADirectX] = 103
        [CTRIANG] = FACCE3D
    End Enum

    ''' <summary>Object snap modes, the index of rito.Osnap().</summary>
    Public Enum OsnapEnum
        ''' <summary>
        ''' No member here has the value 0, so an OsnapEnum field that was never assigned holds a
        ''' value with no name.
        ''' </summary>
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
        ''' <summary>
        ''' Values 1 to 13 match OsnapEnum member for member, so a mode converts to the snap kind by
        ''' number alone. Both lists must grow together for that to keep holding.
        ''' </summary>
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
        ''' <summary>
        ''' These grip kinds start at 101, which keeps them apart from the entity codes 0 to 16 and
        ''' the 100 to 103 range of EntityTypeEnum.
        ''' </summary>
        PuntiTopoSel = 101
        PuntiTopoTxt = 102
        PuntiTopoRot = 103
    End Enum

    ''' <summary>rito.SelezioneAttiva flags.</summary>
    Public Enum SelectionTypes As Short
        ''' <summary>
        ''' This is the only flag defined, so a selection state can be tested with And against 1.
        ''' </summary>
        Selected = 1
    End Enum

    Public Enum ContornoTypeEnum As Short
        ''' <summary>
        ''' The only named contour kind is 0, the value of a newly created field.
        ''' </summary>
        CNT_UNDEF = 0
    End Enum

    ''' <summary>Contorno.Tipo: 0 deleted.</summary>
    Public Enum TipoContorno As Short
        ''' <summary>
        ''' 0 here matches Nullo in EntityTypeEnum: a zero type means deleted for contours as well
        ''' as for entities.
        ''' </summary>
        Deleted = 0
    End Enum

    ''' <summary>Undo record codes written by the commands.</summary>
    Public Enum UndoCodici As Short
        ''' <summary>
        ''' Undo codes run from 140 to 145 across this enum, FunctionsInterCode and UndoEvents with
        ''' no value repeated, so each record code names a single action.
        ''' </summary>
        SelIns_UnisciPolilinee = 140
        ModifCont_PolilineeQuota = 141
    End Enum

    Public Enum FunctionsInterCode As Short
        ''' <summary>
        ''' 142 sits between the codes of UndoCodici and UndoEvents, so a new code has to avoid the
        ''' whole range 140 to 145.
        ''' </summary>
        ModificaStatoContorni = 142
    End Enum

    ''' <summary>Undo record codes of the polyline edits in rito.ModificaPolilinee.</summary>
    Public Enum UndoEvents As Short
        ''' <summary>
        ''' These three codes follow 142 in order.
        ''' </summary>
        urModPoly = 143
        urDelPoly = 144
        urDelCnt = 145
    End Enum

    ''' <summary>Disegno.Flags of a polyline.</summary>
    Public Enum EntFlagsEnum As Short
        openPolyline = 0
        ''' <summary>
        ''' For a closed polyline (0,0), (3,0), (3,4), createPointsfromEntity measures 3 + 4 + 5 =
        ''' 12. With n = 4 the step is 3 and it yields (3,0), (3,3) and, on the closing side at t =
        ''' 0.4, (1.8,2.4). No point is placed at the end, 12.
        ''' </summary>
        closedPolyline = 1
    End Enum

    ''' <summary>Which unit NumFormat.MyOutFormat appends (its third argument; 0 none).</summary>
    Public Enum ChartFormats As Short
        ''' <summary>
        ''' 0 appends no unit, 1 a distance unit and 2 an area unit.
        ''' </summary>
        Unitless = 0
        UnitMisDist = 1
        UnitMisArea = 2
    End Enum

End Namespace
