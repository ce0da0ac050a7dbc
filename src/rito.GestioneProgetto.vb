' Builds and drives the project tree panel of the rito form. AggiornaGestioneProgetto clears
' TreeProject and refills it from the active document's points, contours, raster images and DEMs,
' and from Pregeo files in the temp folder. Each node key holds a group prefix and indexes
' separated by semicolons. The single-click handler sends a clicked node to selection or zoom,
' depending on which of two toolbar toggles is checked, and the toggle handlers keep only one of
' them checked. The double-click handler splits the same keys on ";" and acts on command, point
' and point-image nodes, so the key formats written by the builder and parsed by the handler must
' stay in step.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Windows.Forms.Integration
Imports System.Runtime.InteropServices
Imports CubeOfficeAppCore
Imports CubeOfficeAppCore.LayerUtils

Imports stdole.StdFormat
Imports AppSharedCS
Imports AppSharedCS.LineHelper

Imports CubeNativeUtilsInterop
Imports CubeNativeUtilsInterop.Geometry
Imports CubeNativeUtilsInterop.Images

Imports CubeOfficeAppCore.var_global
Imports CubeDoc
Imports System.IO
Imports AppSharedCS.MathFun

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Gestione Progetto"

    ''' <summary>
    ''' Rebuilds the whole tree in a fixed order: three command nodes, then points ("pt"), contours
    ''' ("cp"), raster images ("ir"), Pregeo ("dp") and DEMs ("dem"), each group only when it has
    ''' content. pointsGroup, pointsFileContent, strflatJoin, msgInit and msgFin are reused scratch
    ''' strings that hold the keys of the current group, child and grandchild, so each Nodes(key)
    ''' lookup reads the value assigned just before it. TreeProject_NodeMouseDoubleClick parses
    ''' these keys, so changing a key format here changes what a double click does.
    ''' </summary>
    Private Sub AggiornaGestioneProgetto()

        ' These collections are taken once from the active document. Points, contours, surveys and
        ' rasters are indexed from 1 below, but DEMs are indexed from 0.
        Dim objDuoDoc2 As CubeDoc.CubeDocument
        Dim objLayers As CubeDoc.CubeLayers
        Dim objPointTop As CubeDoc.CubePuntiTopo
        Dim objCNT As CubeDoc.CubeContorni
        Dim objImg As CubeDoc.CubeEntRaster
        Dim objLib As CubeDoc.CubeFieldbook
        Dim objDEM As CubeDoc.CubeDEMs

        Dim i As Integer
        Dim pointsGroup As String
        Dim pointsFileContent As String

        Dim strflatJoin As String
        Dim msgInit As String
        Dim msgFin As String

        Dim aCount As Integer

        If tbTree.Visible Then 'meglio controllare con if e non con with perchè se il config è dtm non deve aggiornare

            objDuoDoc2 = getActiveDocument()

            ' TypeOf on Nothing is False in Visual Basic, so a missing document also returns here,
            ' before BeginUpdate, and the tree keeps its old content.
            If Not (TypeOf (objDuoDoc2) Is CubeBaseDocument) Then Return

            objLayers = objDuoDoc2.GetLayers
            objPointTop = objDuoDoc2.GetPuntiTopo
            objCNT = objDuoDoc2.GetContorni
            objImg = objDuoDoc2.GetEntRaster
            objLib = objDuoDoc2.GetFieldbook
            objDEM = objDuoDoc2.GetDEMs

            ' BeginUpdate suspends redraw while the tree is emptied and refilled. The matching
            ' EndUpdate sits at the end of this If block, so any early exit added between the two
            ' must still reach EndUpdate.
            TreeProject.BeginUpdate()
            TreeProject.Nodes.Clear()

            ' These are reset here, and each group below assigns its own value before using it.
            pointsGroup = ""
            pointsFileContent = ""
            strflatJoin = ""
            msgInit = ""

            ' Command nodes are keyed "cmd;<command>". A double click splits off the second part
            ' and sends it with InviaComando, so "cmd;open2dwnd" sends "open2dwnd". The node text
            ' comes from the message table, and the same name serves as both image keys.
            TreeProject.Nodes.Add("cmd;openfbwnd", MsgLoaderImp.GetMsg(938), "openfbwnd", "openfbwnd")
            TreeProject.Nodes.Add("cmd;open2dwnd", MsgLoaderImp.GetMsg(560), "open2dwnd", "open2dwnd")
            TreeProject.Nodes.Add("cmd;open3dwnd", MsgLoaderImp.GetMsg(561), "open3dwnd", "open3dwnd")


            'Tree Punti
            Dim aImgCount As Integer

            ' The points group appears only when the collection is not empty. Deleted points are
            ' skipped but keep their index, so child keys can have gaps, such as "pts;1" followed
            ' by "pts;3".
            If objPointTop.GetCount > 0 Then
                pointsGroup = "pt"
                TreeProject.Nodes.Add(pointsGroup, MsgLoaderImp.GetMsg(253), "list_punti", "list_punti")
                ' i is 1-based and is written into the key, and a double click passes it back to
                ' PointByIndexNoThrow.
                For i = 1 To objPointTop.GetCount

                    Dim aPoint = objPointTop.PointByIndex(i)

                    If Not aPoint.IsDeleted Then

                        ' Fixed coordinates take priority over sources, so a point with fixed
                        ' coordinates and three sources still gets the fixedpt icon.
                        If aPoint.HasFixedCoords Or aPoint.GetCoordSourcesCount = 0 Then 'GetCoordSourcesCount = 0 se scarico un file csv senza stazioni avvio la gestione punti, le coordinate vanno riportate nel punto e visualizzate in gestione progetto come punti fissi con il triangolo giallo
                            ' The key is "pt" & "s;" & index, so point 4 gives "pts;4". The image
                            ' block below looks up exactly this string.
                            pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                            TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "fixedpt", "fixedpt")
                        ElseIf aPoint.HasAnyCoordSources Then
                            ' Two or more sources get the mediaCoord_1 icon whatever their types
                            ' are.
                            If aPoint.GetCoordSourcesCount > 1 Then
                                pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "mediaCoord_1", "mediaCoord_1")
                            ElseIf aPoint.GetCoordSourcesCount = 1 Then
                                ' With a single source only these four types get a node. Any other
                                ' type adds no point node, and its images are then not listed.
                                Dim aSrcType As PointCoordSourceType = aPoint.GetCoordSourceType(0)
                                If aSrcType = PointCoordSourceType.TotalStation Then
                                    pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "tsstation", "tsstation")
                                ElseIf aSrcType = PointCoordSourceType.TotalStationShot Then
                                    pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "ts", "ts")
                                ElseIf aSrcType = PointCoordSourceType.GpsStation Then
                                    pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "gpsStation", "gpsStation")
                                ElseIf aSrcType = PointCoordSourceType.GpsRoverPosition Then
                                    pointsFileContent = pointsGroup & "s;" & i.ToString.Trim
                                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aPoint.Nome, "gps", "gps")
                                End If
                            End If
                        End If

                        'img
                        If aPoint.Risorsa <> "" AndAlso TreeProject.Nodes(pointsGroup).Nodes.ContainsKey(pointsGroup & "s;" & i.ToString.Trim) Then
                            ' The image nodes hang under the node keyed by pointsFileContent. This
                            ' block therefore runs only when one of the branches above has just
                            ' added this point's node under that key. Every image of a point gets
                            ' the same key, "pts;<index>;img". The key is only split on double
                            ' click, while the node text carries the file name that gets opened.
                            aImgCount = StringUtils.estrai("|", aPoint.Risorsa)
                            ' The return of estrai is taken as the number of "|"-separated pieces
                            ' in Risorsa, and StrEstr is read with z - 1, so a count of 2 reads
                            ' pieces 0 and 1. Each piece becomes the node text, which a double
                            ' click then opens as a file path.
                            For z = 1 To aImgCount
                                strflatJoin = pointsFileContent & ";img"
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, StringUtils.StrEstr(z - 1), "raster_sing", "raster_sing")
                            Next
                        End If
                    End If

                Next
            End If



            'Tree Contorni
            If objCNT.GetCount > 0 Then

                ' Contour group "cp" has three fixed subgroups keyed "cppr", "cped" and "cpdt".
                ' All three are added whenever any contour exists, even if no contour of their
                ' kind follows, and the later Nodes(pointsFileContent) lookups rely on them being
                ' present.
                pointsGroup = "cp"
                TreeProject.Nodes.Add(pointsGroup, MsgLoaderImp.GetMsg(614), "part_e_cont", "part_e_cont")

                pointsFileContent = pointsGroup & "pr"
                TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, MsgLoaderImp.GetMsg(615), "cont_pregeo", "cont_pregeo")

                pointsFileContent = pointsGroup & "ed"
                TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, MsgLoaderImp.GetMsg(617), "edm", "edm")

                pointsFileContent = pointsGroup & "dt"
                TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, MsgLoaderImp.GetMsg(618), "cont_dtm", "cont_dtm")

                Dim aLib As CubeDoc.CubeSurvey
                Dim idLib As Integer
                Dim aCnt As CubeDoc.Contorno
                Dim eLayer As CubeDoc.Types.Layer

                Dim aTitolo As String
                Dim a_idx As Integer

                For i = 1 To objCNT.GetCount

                    aCnt = objCNT.ContornoByIndex(i)

                    ' Contours with Tipo 0 or less get no node. Positive types other than 1 to 7,
                    ' 10 and 11 still run the survey search and layer lookup below, but they match
                    ' no Case and add nothing either.
                    If aCnt.Tipo > 0 Then

                        ' This default title from the message table is kept when no survey matches
                        ' the contour.
                        aTitolo = MsgLoaderImp.GetMsg(10288)
                        ' A linear search for the survey whose idLibretto equals the contour's.
                        ' Surveys with idLibretto 0 or less are never matched, and the first match
                        ' ends the search, so a contour with idLibretto 0 always keeps the default
                        ' title.
                        For idLib = 1 To objLib.GetSurveyCount
                            aLib = objLib.SurveyByIndex(idLib)
                            If (aLib.idLibretto > 0) Then
                                If (aCnt.idLibretto = aLib.idLibretto) Then
                                    aTitolo = aLib.Titolo
                                    Exit For
                                End If
                            End If
                        Next

                        ' The contour's layer index picks the layer whose name goes on the
                        ' contour's layer child. This lookup runs for every positive type,
                        ' including types that match no Case.
                        eLayer = objLayers.LayerByIndex(aCnt.layer)

                        ' Every handled Case builds the same kinds of nodes and differs only in
                        ' subgroup, type letter and icon. Type 1 goes under "cppr" with letter c.
                        ' Types 2 to 7 go under "cped" with letters p, f, i, s, a and l. Types 10
                        ' and 11 go under "cpdt" with v and e. Types 2 and 7 share the particella
                        ' icon and differ only by their letter.
                        Select Case aCnt.Tipo
                            '----------------------------------------------------------------------------
                            Case 1

                                pointsFileContent = pointsGroup & "pr"
                                ' The contour key is subgroup & letter & ";" & index, so contour 7
                                ' of type 1 gives "cpprc;7". Its layer and title children append
                                ' ";layer;7" and ";titlib;7", which repeats the index.
                                strflatJoin = pointsFileContent & "c;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "cont_pregeo_sing", "cont_pregeo_sing")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                ' Subtracting 2 from the piece count makes the zero-based loop
                                ' stop one piece short. A return of 5 gives jj from 0 to 3, so
                                ' piece 4 is never read. A return of 1 or less makes aCount
                                ' negative, and the loop does not run.
                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jj = 0 To aCount
                                    ' Each point name is resolved to an index through a_idx. Only
                                    ' names that come back with a positive index get a child,
                                    ' keyed contour key & ";" & index (for example "cpprc;7;12"),
                                    ' with the name as its text.
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jj), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jj), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 2 ' su edm

                                pointsFileContent = pointsGroup & "ed"
                                ' Type 2 uses the shared "cped" subgroup. From here on, each Case
                                ' repeats the layer, title and point-name steps of type 1 with its
                                ' own letter and icon.
                                strflatJoin = pointsFileContent & "p;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "particella", "particella")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                ' Same piece-count rule as type 1: the highest piece index read is
                                ' the count minus 2.
                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For ji = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(ji), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(ji), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 3 ' su Fabbricati e in generale volumi

                                pointsFileContent = pointsGroup & "ed"
                                ' The letter f keeps type 3 keys apart from the other types under
                                ' "cped", for example "cpedf;9" against "cpedp;9".
                                strflatJoin = pointsFileContent & "f;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "fabbricato", "fabbricato")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jm = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jm), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jm), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 4 ' su interno

                                pointsFileContent = pointsGroup & "ed"
                                strflatJoin = pointsFileContent & "i;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "area_interna", "area_interna")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jk = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jk), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jk), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 5 ' su Contorno di strade

                                pointsFileContent = pointsGroup & "ed"
                                strflatJoin = pointsFileContent & "s;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "strada", "strada")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jl = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jl), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jl), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 6 ' su acqua

                                pointsFileContent = pointsGroup & "ed"
                                strflatJoin = pointsFileContent & "a;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "acqua", "acqua")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jg = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jg), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jg), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 7 ' su superfici libere

                                pointsFileContent = pointsGroup & "ed"
                                ' Type 7 shares its icon with type 2, so in the tree the two
                                ' differ only through the letter l in the key.
                                strflatJoin = pointsFileContent & "l;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "particella", "particella")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jf = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jf), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jf), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 10 ' su contorno di vincolo

                                ' Types 10 and 11 are the only ones placed under "cpdt".
                                pointsFileContent = pointsGroup & "dt"
                                strflatJoin = pointsFileContent & "v;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "vincolo", "vincolo")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For je = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(je), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(je), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                            Case 11 'su contorno di esclusione

                                pointsFileContent = pointsGroup & "dt"
                                ' Exclusion contours use the letter e, so contour 5 of this type
                                ' is keyed "cpdte;5".
                                strflatJoin = pointsFileContent & "e;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, aCnt.Nome, "esclusione", "esclusione")

                                msgInit = strflatJoin & ";layer;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, eLayer.Nome, "layer", "layer")

                                msgInit = strflatJoin & ";titlib;" & i.ToString.Trim
                                TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgInit, aTitolo, "libretto", "libretto")

                                aCount = StringUtils.estrai("|", aCnt.StriPunti) - 1 - 1
                                For jh = 0 To aCount
                                    objPointTop.PointAndIndexByName(StringUtils.StrEstr(jh), a_idx)
                                    If a_idx > 0 Then
                                        msgFin = strflatJoin & ";" & a_idx.ToString.Trim
                                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes(strflatJoin).Nodes.Add(msgFin, StringUtils.StrEstr(jh), "punto", "punto")
                                    End If
                                Next

                                '----------------------------------------------------------------------------
                        End Select 'fine select
                    End If
                Next

            End If


            'Tree Immagini Raster
            If objImg.GetCount > 0 Then

                ' The raster group key is "ir", and only images whose Layer is greater than 0 are
                ' listed.
                pointsGroup = "ir"

                ' The first pass only adds the group header, once, as soon as it finds one
                ' listable image. If no image has a layer above 0, no header is added.
                For i = 1 To objImg.GetCount
                    If objImg.EntRasterByIndex(i).Layer > 0 Then
                        TreeProject.Nodes.Add(pointsGroup, MsgLoaderImp.GetMsg(97), "raster_list", "raster_list")
                        Exit For
                    End If
                Next

                ' The second pass applies the same Layer > 0 test as the first, which guarantees
                ' that Nodes("ir") exists whenever it is indexed below. The two tests must stay
                ' identical.
                For i = 1 To objImg.GetCount
                    Dim aImg As CubeDoc.Types.RasterImage
                    If objImg.EntRasterByIndex(i).Layer > 0 Then
                        aImg = objImg.EntRasterByIndex(i)

                        Dim eLayer As CubeDoc.Types.Layer = objLayers.LayerByIndex(aImg.Layer)

                        ' The image key is "ir;<i>" with the raster file name as text. Its
                        ' children are keyed ";la", ";wi", ";wim", ";he" and ";hem" for layer,
                        ' pixel width, measured width, pixel height and measured height.
                        pointsFileContent = pointsGroup & ";" & i.ToString.Trim
                        TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aImg.FileRaster, "raster_sing", "raster_sing")

                        strflatJoin = pointsFileContent & ";la"
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, eLayer.Nome, "layer", "layer")

                        strflatJoin = pointsFileContent & ";wi"
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "B = " & NumFormat.MyOutFormat(aImg.Bmp.Width, "0", 0) & " pixel", "dim_oriz", "dim_oriz")

                        strflatJoin = pointsFileContent & ";wim"
                        ' Measured width is pixel width times FattScalaX times UniMisDist, shown
                        ' with dec_mis decimals and the unit symbol. For example, 2000 pixels at
                        ' 0.05 with a factor of 1 shows 100.
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "B = " & NumFormat.MyOutFormat((aImg.Bmp.Width * aImg.FattScalaX * AppShared.ModUniMeasure.UniMisDist), CubeOfficeAppCore.var_global.dec_mis, 0) & " (" & AppShared.ModUniMeasure.UnitDistSymb & ")", "dim_oriz", "dim_oriz")

                        strflatJoin = pointsFileContent & ";he"
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "H = " & NumFormat.MyOutFormat((aImg.Bmp.Height), "0", 0) & " pixel", "dim_vert", "dim_vert")

                        strflatJoin = pointsFileContent & ";hem"
                        ' Height uses FattScalaY, so an image with different X and Y factors gets
                        ' a different measured size per pixel on each axis.
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "H = " & NumFormat.MyOutFormat((aImg.Bmp.Height * aImg.FattScalaY * AppShared.ModUniMeasure.UniMisDist), CubeOfficeAppCore.var_global.dec_mis, 0) & " (" & AppShared.ModUniMeasure.UnitDistSymb & ")", "dim_vert", "dim_vert")
                    End If
                Next

            End If


            ' The Pregeo group depends only on files in mStrTempFolder, not on the document, and
            ' any one of the five files adds "dp". Or evaluates every File.Exists call, not just
            ' those up to the first True.
            If System.IO.File.Exists(mStrTempFolder + "relpreg.tdl") Or System.IO.File.Exists(mStrTempFolder + "daticens.tdl") Or System.IO.File.Exists(mStrTempFolder + "dittaedm.tdl") Or System.IO.File.Exists(mStrTempFolder + "modcens.tdl") Or System.IO.File.Exists(mStrTempFolder + "fileemp.tdl") Then
                pointsGroup = "dp"
                TreeProject.Nodes.Add(pointsGroup, "Pregeo", "pregeo", "pregeo")
                ' Only two of the five files add a child, so with only relpreg.tdl, daticens.tdl
                ' or modcens.tdl present, the group is shown empty.
                If System.IO.File.Exists(mStrTempFolder + "dittaedm.tdl") Then
                    pointsFileContent = pointsGroup & "ditta"
                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, "Ditta EDM", "ditta", "ditta")
                End If
                If System.IO.File.Exists(mStrTempFolder + "fileemp.tdl") Then
                    pointsFileContent = pointsGroup & "emp"
                    TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, "Estr. EMP associato", "map-icon", "map-icon")
                End If
            End If

            'Tree DEM
            If objDEM.GetCount > 0 Then

                pointsGroup = "dem"
                TreeProject.Nodes.Add(pointsGroup, "DEM", "dem_multi", "dem_multi")
                ' DEMs run from 0 to GetCount - 1, unlike the 1-based loops above, so the first
                ' DEM's key is "dem;0". Deleted DEMs are skipped but keep their index.
                For i = 0 To objDEM.GetCount - 1
                    Dim aDEM As CubeDoc.CubeDEM
                    aDEM = objDEM.DEMByIndex(i)
                    If Not aDEM.IsDeleted Then

                        Dim eLayer As CubeDoc.Types.Layer = objLayers.LayerByIndex(aDEM.Layer)

                        pointsFileContent = pointsGroup & ";" & i.ToString.Trim
                        TreeProject.Nodes(pointsGroup).Nodes.Add(pointsFileContent, aDEM.Nome, "dem_singolo", "dem_singolo")
                        strflatJoin = pointsFileContent & ";la"
                        TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, eLayer.Nome, "layer", "layer")

                        ' The ON/OFF child shows the layer's Visibile flag at rebuild time and
                        ' uses the key ";onoff" either way. It changes only when the tree is
                        ' rebuilt.
                        If eLayer.Visibile Then
                            strflatJoin = pointsFileContent & ";onoff"
                            TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "ON", "layer_on", "layer_on")
                        Else
                            strflatJoin = pointsFileContent & ";onoff"
                            TreeProject.Nodes(pointsGroup).Nodes(pointsFileContent).Nodes.Add(strflatJoin, "OFF", "layer_off", "layer_off")
                        End If
                    End If
                Next
            End If

            ' Pairs with BeginUpdate above and runs on every path that cleared the tree.
            TreeProject.EndUpdate()
        End If 'Visualizzazione tree
    End Sub


    Private Sub tbProject_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' Manual rebuild: the tree is refilled first, and SistemaLayoutFin is called after it.
    ''' </summary>
    Private Sub tbRegenTreeProject_Click(sender As Object, e As EventArgs) Handles tbRegenTreeProject.Click
        AggiornaGestioneProgetto()
        SistemaLayoutFin()
    End Sub

#End Region

#Region "Gestione progetto: pulsanti Zoom-Seleziona"

    ''' <summary>
    ''' The select and zoom buttons work as a pair. Each handler checks its own button and unchecks
    ''' the other, so after either click exactly one is checked and NodeMouseClick runs a single
    ''' action.
    ''' </summary>
    Private Sub tbSelGestProgetto_Click(sender As Object, e As EventArgs) Handles tbSelGestProgetto.Click
        tbSelGestProgetto.Checked = True
        tbZoomGestProgetto.Checked = False
    End Sub

    Private Sub tbZoomGestProgetto_Click(sender As Object, e As EventArgs) Handles tbZoomGestProgetto.Click
        tbSelGestProgetto.Checked = False
        tbZoomGestProgetto.Checked = True
    End Sub

#End Region

#Region "Gestione Progetto: click"

    ''' <summary>
    ''' These are two independent If tests rather than ElseIf. Because the toggle handlers leave one
    ''' button checked, one action runs per click, and the clicked node reaches it inside e.
    ''' </summary>
    Private Sub TreeProject_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeProject.NodeMouseClick
        If tbSelGestProgetto.Checked = True Then
            SelezioneDaGestioneProgetto(e)
        End If
        If tbZoomGestProgetto.Checked = True Then
            ZoomDaGestioneProgetto(e)
        End If
    End Sub

    ''' <summary>
    ''' Acts only on keys whose first part is "cmd" or "pts". Other keys, such as "ir;3", "dem;0" or
    ''' contour keys like "cpprc;7", fall through the Select and do nothing.
    ''' </summary>
    Private Sub TreeProject_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeProject.NodeMouseDoubleClick

        Dim objDuoDoc As CubeDocument
        Dim arrNodeSplit() As String
        Dim IsNodeSplitNothing As Boolean
        Dim aNObPrt As Integer

        Dim msg As String
        Dim idx As Integer

        objDuoDoc = getActiveDocument()

        If IsNothing(objDuoDoc) = False Then
            ' Splits the node key on ";", and a Nothing result is counted as zero parts, so
            ' nothing happens.
            arrNodeSplit = StringUtils.SplitStrToArray(";", e.Node.Name)
            IsNodeSplitNothing = IsNothing(arrNodeSplit)
            If IsNodeSplitNothing = True Then
                aNObPrt = 0
            Else
                aNObPrt = arrNodeSplit.GetLength(0)
            End If
            If aNObPrt > 0 Then

                Dim objLayers As CubeDoc.CubeLayers
                Dim objPointTop As CubeDoc.CubePuntiTopo

                Select Case arrNodeSplit(0)
                    Case "cmd"
                        ' Exactly two parts are needed, so "cmd;open3dwnd" sends "open3dwnd" with
                        ' False as the second argument.
                        If aNObPrt = 2 Then
                            InviaComando(arrNodeSplit(1), False)
                        End If
                    Case "pts"
                        ' Two parts mean a point node "pts;<i>", and three parts an image node
                        ' "pts;<i>;img". Other lengths are ignored.
                        If aNObPrt = 2 Then
                            objLayers = objDuoDoc.GetLayers
                            objPointTop = objDuoDoc.GetPuntiTopo

                            ' The index is the loop counter written by AggiornaGestioneProgetto,
                            ' so it is numeric. After edits to the document it may no longer fetch
                            ' a point, which the IsNothing check below covers.
                            idx = Convert.ToInt32(arrNodeSplit(1))

                            Dim aPointTop = objPointTop.PointByIndexNoThrow(idx)

                            If Not (IsNothing(aPointTop)) Then
                                Dim aPuntoInLayer As CubeDoc.Types.Layer
                                aPuntoInLayer = objLayers.LayerByIndex(aPointTop.Layer)
                                ' Calling UnselectAll before setting Sel leaves this point as the
                                ' only selected one. The point is then highlighted, the window
                                ' bitmaps are refreshed, and the command from the message table is
                                ' sent with True.
                                objPointTop.UnselectAll()
                                aPointTop.Sel = True

                                'probabilmente in questo os è più sensato mettere il punto in lista (con apposito layer creado se necessario)

                                EvidenziaPuntoTopo(idx)
                                UpgradeWindowsBitmap()

                                InviaComando(MsgLoaderImp.GetMsg(1248), True)
                            End If
                        ElseIf aNObPrt = 3 Then
                            Try
                                ' For image nodes the file path is the node text, not the key,
                                ' because every image of a point shares "pts;<i>;img". A missing
                                ' file does nothing, and any exception from Process.Start is
                                ' caught and dropped without a message.
                                If File.Exists(e.Node.Text) Then
                                    msg = e.Node.Text
                                    Process.Start(msg)
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                End Select
            End If
        End If
    End Sub

#End Region

End Class
