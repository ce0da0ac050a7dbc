Namespace CubeOfficeAppCore

    Public Class AppWindowIDs

        ' The values the code's numbers imply: 1 the plan (2D) view, 2 the section, 3 the 3D view.
        ' As Short, because the undo records write the window id as an Int16.
        Public Enum ActiveWindowEnum As Short
            wndNOOP = 0
            wndCAD2D = 1
            Sezione = 2
            wndCAD3D = 3
            wndFBOOK = 4
            wndTPOINT = 5

            CAD_WINDOW = wndCAD2D
            CAD2D = wndCAD2D
            CAD = wndCAD2D
            eCAD2DWindow = wndCAD2D
            Window2D = wndCAD2D
            CADpiano = wndCAD2D
            win2D = wndCAD2D
            PJ2D = wndCAD2D
            LayoutCAD = wndCAD2D
            eCAD2DSheet = wndCAD2D
            RilievoPlanoAltimetrico = wndCAD2D
            IsFormCAD2D = wndCAD2D
            DocumentoCAD2D = wndCAD2D
            WindowPianta = wndCAD2D
            W2Dwin = wndCAD2D
            Planimetria = wndCAD2D
            Pianta = wndCAD2D
            wFloor = wndCAD2D
            piantaVirtuale = wndCAD2D
            piantaBase = wndCAD2D
            fTopo_2DWin = wndCAD2D
            awGrafica = wndCAD2D
            WinPianta = wndCAD2D
            View_PcWindFin = wndCAD2D
            PLANIMETRY = wndCAD2D
            PIANTA2D = wndCAD2D
            CAD2DWindow = wndCAD2D
            C2D = wndCAD2D
            ActivewinOrizzontale = wndCAD2D

            WSezwin = Sezione
            RilievoAltimetrico = Sezione
            ActivewinVerticale = Sezione

            CAD3D_WINDOW = wndCAD3D
            CAD3D = wndCAD3D
            WIndow3D = wndCAD3D
            eCAD3DWindow = wndCAD3D
            win3D = wndCAD3D
            PJ3D = wndCAD3D
            TopografiaTridimensionale = wndCAD3D
            IsFormCAD3D = wndCAD3D
            Finestra3D = wndCAD3D
            CADPRO = wndCAD3D
            ActiveWindow3D = wndCAD3D
            Wind3D = wndCAD3D
            W3Dwin = wndCAD3D
            Pro3D = wndCAD3D
            I3D = wndCAD3D
            DocumentoCAD3D = wndCAD3D
            CADWINDOW3D = wndCAD3D
            CADSpace_3DObject = wndCAD3D
            CAD3DMapXtreme = wndCAD3D
            ASSONOMETRIA = wndCAD3D

            WindowTable = wndTPOINT
            ARCHPTS = wndTPOINT

            awCommands = wndNOOP
            Pregeo = wndNOOP
            CADListino = wndNOOP
            topologia = wndNOOP
            DEM = wndNOOP
            ExternalWindow = wndNOOP
            Browser = wndNOOP
        End Enum

    End Class

    Public Module ActiveWindowModule

        ' The same answer as the main window's own getActiveWindow, for the code that asks the library.
        Public Function getActiveWindow() As AppWindowIDs.ActiveWindowEnum
            Dim main As Form = TryCast(AppReferences.RitoIntf, Form)
            If main Is Nothing OrElse main.ActiveMdiChild Is Nothing Then Return AppWindowIDs.ActiveWindowEnum.wndNOOP
            Select Case main.ActiveMdiChild.GetType().Name
                Case "frm_CAD2D" : Return AppWindowIDs.ActiveWindowEnum.wndCAD2D
                Case "frm_CAD3D" : Return AppWindowIDs.ActiveWindowEnum.wndCAD3D
                Case "FbookEditor" : Return AppWindowIDs.ActiveWindowEnum.wndFBOOK
                Case "frm_Modeless_TabCoord" : Return AppWindowIDs.ActiveWindowEnum.wndTPOINT
            End Select
            Return AppWindowIDs.ActiveWindowEnum.wndNOOP
        End Function

    End Module

    Public Class SelezioneTypes
        ' The flags of rito.SelezioneAttiva: 1 CAD entities, 2 survey points, 3 either.
        Public Enum SelezioneTypeEnum As Short
            SelCAD_Only = 1
            SelPTOPO_Only = 2
            SelSpecial_ONLY = 3
        End Enum
    End Class

    ' The same flags of SelezioneAttiva under the names the commands use (4 outlines).
    Public Enum SystemTypes As Short
        ST_ENTGRAFICA = 1
        ST_PUNTOGRAFICO = 2
        ST_CONTORNO = 4
    End Enum

    Public Enum GRAPHIC_TYPES As Short
        COORD_2D = 1
    End Enum

    ' The text styles of the ADDTEXT records of rito.FormattedText.
    Public Enum cFont As Short
        None = 0
        Bold = 1
    End Enum

    ' The drawing settings rito.FileRecentiModuli sets back to "by layer": var_global.ImpostDis(1..3).
    Public Enum OsnapInt As Short
        tct = 1
        int = 2
        per = 3
    End Enum

    ' Commands named through the catalogue: GetCmdName(BoundaryTL) is "boundarytl".
    Public Enum ALEvents
        BoundaryTL = 2802
    End Enum

    Public Enum RitoRuntimeOptionEnum
        NoRegenGr
        ViewportBackColor
        CurrentScale
        LibrettoVariable
        WindowState
        WindowSize
        Ombre3D
        OmbreBordo3D
        ' rito.GetRuntimeOption gives the fieldbook scheme (mSchemaLibretto) for LibrettoVariable.
        SchemaLibretto = LibrettoVariable
    End Enum

End Namespace
