' Computes the drawable geometry of linear dimensions and ZDimensionEntity marks, and the label
' text a dimension displays. CostruisciQuotatura takes the two measured points in vertices 7 and 8
' and a placement point in vertex 1. It derives the dimension line, the extension lines and the
' text anchor, and writes them back into the entity's vertex slots. It calls StringaQuotatura to
' measure the label, and that function formats the length this same routine stores just before the
' call. CostruisciQuotaturaAltim lays out a marker and a text anchor around a base point. Both
' measure text with the plan buffer's Graphics and scale by the window's screen factor.
Imports CubeOfficeAppCore.var_global
Imports CubeOfficeAppCore
Imports CubePCLCoreInterop
Imports AppShared
Imports AppShared.StringUtils
Imports AppSharedCS
Imports AppSharedCS.NumFormat
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeCustomComponents
Imports CubeNativeUtilsInterop
Imports System.Windows.Forms.Ribbon
Imports System.Drawing
Imports System.Math
Imports CubeAMInterop

Partial Public Class rito
    Inherits RibbonForm
    Implements RitoInterfaceDef


#Region "Quotature"
    ''' <summary>
    ''' Rebuilds the derived vertices of a linear dimension from several inputs: vertices 7 and 8
    ''' are the measured points and vertex 1 is the placement point. Vertex 0 gives x, the gap
    ''' before each measured point, and y, the overshoot past the dimension line. Vertex 10 x is the
    ''' text height factor, and vertex 11 gives y, the text placement, and z, the suppressed
    ''' extension lines. Offsets are applied as distance*Sin(azimuth) on x and distance*Cos(azimuth)
    ''' on y.
    ''' </summary>
    Sub CostruisciQuotatura(ByRef EntCAD As DimensionEntity)
        Dim AzimutDim As Double
        Dim AzimutCDim As Double
        Dim CDim As co2d
        Dim CProj As co2d
        Dim aX As Double
        Dim aY As Double
        Dim StriQt As String
        Dim FontQt As Font
        Dim CharPTXT As Single
        Dim cImgCostruz As Graphics
        Dim dimStri As SizeF
        dimStri = New SizeF
        ' Copy the placement point before vertex 1 is overwritten below. Flags 1 keeps only its y,
        ' Flags 2 only its x, and Flags 3 only its distance from the measured line.
        CDim.x = EntCAD.VertexCoords(1).x
        CDim.y = EntCAD.VertexCoords(1).y
        ' Flags values other than 1, 2 and 3 leave vertices 1 and 2 as they are.
        Select Case EntCAD.Flags
            Case 1
                EntCAD.SetVertexX(1, EntCAD.VertexCoords(7).x)
                EntCAD.SetVertexY(1, CDim.y)
                EntCAD.SetVertexZ(1, EntCAD.VertexCoords(7).z)
                EntCAD.SetVertexX(2, EntCAD.VertexCoords(8).x)
                EntCAD.SetVertexY(2, CDim.y)
                EntCAD.SetVertexZ(2, EntCAD.VertexCoords(8).z)
            Case 2
                EntCAD.SetVertexX(1, CDim.x)
                EntCAD.SetVertexY(1, EntCAD.VertexCoords(7).y)
                EntCAD.SetVertexZ(1, EntCAD.VertexCoords(7).z)
                EntCAD.SetVertexX(2, CDim.x)
                EntCAD.SetVertexY(2, EntCAD.VertexCoords(8).y)
                EntCAD.SetVertexZ(2, EntCAD.VertexCoords(8).z)
            Case 3
                aX = EntCAD.VertexCoords(8).x - EntCAD.VertexCoords(7).x
                aY = EntCAD.VertexCoords(8).y - EntCAD.VertexCoords(7).y
                ThpCAD.Azimut(aX, aY, AzimutDim)
                aX = CDim.x - EntCAD.VertexCoords(7).x
                aY = CDim.y - EntCAD.VertexCoords(7).y
                ThpCAD.Azimut(aX, aY, AzimutCDim)
                fCAD.ProiectionPointOnLine(EntCAD.VertexCoords(7).x, EntCAD.VertexCoords(7).y, EntCAD.VertexCoords(8).x, EntCAD.VertexCoords(8).y,
                                           CDim.x, CDim.y, CProj.x, CProj.y)
                aX = CProj.x - CDim.x
                aY = CProj.y - CDim.y
                If AzimutCDim <= AzimutDim Then
                    EntCAD.SetVertexX(1, EntCAD.VertexCoords(7).x + (Sqrt((aX * aX) + (aY * aY))) * Sin(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexY(1, EntCAD.VertexCoords(7).y + (Sqrt((aX * aX) + (aY * aY))) * Cos(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexZ(1, EntCAD.VertexCoords(7).z)
                    EntCAD.SetVertexX(2, EntCAD.VertexCoords(8).x + (Sqrt((aX * aX) + (aY * aY))) * Sin(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexY(2, EntCAD.VertexCoords(8).y + (Sqrt((aX * aX) + (aY * aY))) * Cos(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexZ(2, EntCAD.VertexCoords(8).z)
                Else
                    EntCAD.SetVertexX(1, EntCAD.VertexCoords(7).x + (Sqrt((aX * aX) + (aY * aY))) * Sin(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexY(1, EntCAD.VertexCoords(7).y + (Sqrt((aX * aX) + (aY * aY))) * Cos(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexZ(1, EntCAD.VertexCoords(7).z)
                    EntCAD.SetVertexX(2, EntCAD.VertexCoords(8).x + (Sqrt((aX * aX) + (aY * aY))) * Sin(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexY(2, EntCAD.VertexCoords(8).y + (Sqrt((aX * aX) + (aY * aY))) * Cos(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexZ(2, EntCAD.VertexCoords(8).z)
                End If
        End Select
        ' Vertex 3 lies on the segment from vertex 1 toward vertex 7 and stops VertexCoords(0).x
        ' short of it. If vertex 1 is 10 units from vertex 7 and the gap is 2, vertex 3 is 8 units
        ' from vertex 1.
        aX = EntCAD.VertexCoords(7).x - EntCAD.VertexCoords(1).x
        aY = EntCAD.VertexCoords(7).y - EntCAD.VertexCoords(1).y
        ThpCAD.Azimut(aX, aY, AzimutDim)
        EntCAD.SetVertexX(3, EntCAD.VertexCoords(1).x + ((Sqrt((aX * aX) + (aY * aY))) - ((EntCAD).VertexCoords(0).x)) * Sin(AzimutDim))
        EntCAD.SetVertexY(3, EntCAD.VertexCoords(1).y + ((Sqrt((aX * aX) + (aY * aY))) - ((EntCAD).VertexCoords(0).x)) * Cos(AzimutDim))
        EntCAD.SetVertexZ(3, EntCAD.VertexCoords(1).z)
        ' Reversing the direction makes vertex 4 extend VertexCoords(0).y beyond the dimension
        ' line, away from the measured point.
        AzimutDim = AzimutDim - PI
        EntCAD.SetVertexX(4, EntCAD.VertexCoords(1).x + ((EntCAD).VertexCoords(0).y) * Sin(AzimutDim))
        EntCAD.SetVertexY(4, EntCAD.VertexCoords(1).y + ((EntCAD).VertexCoords(0).y) * Cos(AzimutDim))
        EntCAD.SetVertexZ(4, EntCAD.VertexCoords(1).z)
        ' The same construction runs for the second side, from vertex 2 toward vertex 8, giving
        ' vertices 5 and 6.
        aX = EntCAD.VertexCoords(8).x - EntCAD.VertexCoords(2).x
        aY = EntCAD.VertexCoords(8).y - EntCAD.VertexCoords(2).y
        ThpCAD.Azimut(aX, aY, AzimutDim)
        EntCAD.SetVertexX(5, EntCAD.VertexCoords(2).x + ((Sqrt((aX * aX) + (aY * aY))) - ((EntCAD).VertexCoords(0).x)) * Sin(AzimutDim))
        EntCAD.SetVertexY(5, EntCAD.VertexCoords(2).y + ((Sqrt((aX * aX) + (aY * aY))) - ((EntCAD).VertexCoords(0).x)) * Cos(AzimutDim))
        EntCAD.SetVertexZ(5, EntCAD.VertexCoords(2).z)
        AzimutDim = AzimutDim - PI
        EntCAD.SetVertexX(6, EntCAD.VertexCoords(2).x + ((EntCAD).VertexCoords(0).y) * Sin(AzimutDim))
        EntCAD.SetVertexY(6, EntCAD.VertexCoords(2).y + ((EntCAD).VertexCoords(0).y) * Cos(AzimutDim))
        EntCAD.SetVertexZ(6, EntCAD.VertexCoords(2).z)
        ' VertexCoords(11).z collapses extension lines onto the dimension line ends: 1 collapses
        ' the first, 2 the second, and 3 both. Any other value keeps both.
        Select Case EntCAD.VertexCoords(11).z
            Case 1
                EntCAD.VertexCoords(3) = EntCAD.VertexCoords(1)
                EntCAD.VertexCoords(4) = EntCAD.VertexCoords(1)
            Case 2
                EntCAD.VertexCoords(5) = EntCAD.VertexCoords(2)
                EntCAD.VertexCoords(6) = EntCAD.VertexCoords(2)
            Case 3
                EntCAD.VertexCoords(3) = EntCAD.VertexCoords(1)
                EntCAD.VertexCoords(4) = EntCAD.VertexCoords(1)
                EntCAD.VertexCoords(5) = EntCAD.VertexCoords(2)
                EntCAD.VertexCoords(6) = EntCAD.VertexCoords(2)
        End Select
        aX = EntCAD.VertexCoords(2).x - EntCAD.VertexCoords(1).x
        aY = EntCAD.VertexCoords(2).y - EntCAD.VertexCoords(1).y
        EntCAD.SetVertexZ(10, Sqrt((aX * aX) + (aY * aY)))

        ' From here AzimutDim is the direction from vertex 1 to vertex 2, and it orients the
        ' label.
        ThpCAD.Azimut(aX, aY, AzimutDim)

        ' Text height is VertexCoords(10).x scaled by CharFact. Vertex 12 stores the label size
        ' divided by the screen factor, while the placement below uses the undivided dimStri
        ' values.
        CharPTXT = EntCAD.VertexCoords(10).x * CharFact
        FontQt = New Font(EntCAD.StriNomi, CharPTXT, FontStyle.Regular)
        dimStri = mCAD2DWindow.GBuffers.BufferGraphicPianta.MeasureString(StringaQuotatura(EntCAD), FontQt)
        EntCAD.SetVertexX(12, dimStri.Width / mCAD2DWindow.R2S2D.FattScreen)
        EntCAD.SetVertexY(12, dimStri.Height / mCAD2DWindow.R2S2D.FattScreen)

        ' For directions in [0, PI) the text runs from vertex 1 toward vertex 2 and is centred.
        ' With length 10 and text width 4, it starts 3 units from vertex 1.
        If AzimutDim >= 0 And AzimutDim < PI Then
            CDim.x = EntCAD.VertexCoords(1).x + (((EntCAD.VertexCoords(10).z / 2.0) - (dimStri.Width / 2.0F)) * (Math.Sin(AzimutDim)))
            CDim.y = EntCAD.VertexCoords(1).y + (((EntCAD.VertexCoords(10).z / 2.0) - (dimStri.Width / 2.0F)) * (Math.Cos(AzimutDim)))
            ' A label wider than the dimension is moved to start at vertex 2. For Flags 1 or 2
            ' dimensions whose vertex 2 lies left of or below vertex 1, it is shifted back by its
            ' width.
            If dimStri.Width > EntCAD.VertexCoords(10).z Then
                CDim.x = EntCAD.VertexCoords(2).x
                CDim.y = EntCAD.VertexCoords(2).y
                Select Case EntCAD.Flags
                    Case 1
                        If EntCAD.VertexCoords(2).x < EntCAD.VertexCoords(1).x Then
                            CDim.x = EntCAD.VertexCoords(2).x - dimStri.Width
                        End If
                    Case 2
                        If EntCAD.VertexCoords(2).y < EntCAD.VertexCoords(1).y Then
                            CDim.y = EntCAD.VertexCoords(2).y - (dimStri.Width * 1.03F)
                        End If
                End Select
            End If
            ' VertexCoords(11).y sets the text offset from the line. With 0 the offset is a full
            ' text height plus 3 percent, toward azimuth -PI/2; 1 uses half that, and 2 puts the
            ' text on the line. Other values leave vertex 9 unchanged.
            Select Case EntCAD.VertexCoords(11).y
                Case 0
                    EntCAD.SetVertexX(9, CDim.x + (dimStri.Height * 1.03F) * Sin(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexY(9, CDim.y + (dimStri.Height * 1.03F) * Cos(AzimutDim - (PI / 2.0)))
                Case 1
                    EntCAD.SetVertexX(9, CDim.x + (dimStri.Height / 2.0F * 1.03F) * Sin(AzimutDim - (PI / 2.0)))
                    EntCAD.SetVertexY(9, CDim.y + (dimStri.Height / 2.0F * 1.03F) * Cos(AzimutDim - (PI / 2.0)))
                Case 2
                    EntCAD.SetVertexX(9, CDim.x)
                    EntCAD.SetVertexY(9, CDim.y)
            End Select
            EntCAD.SetVertexZ(9, EntCAD.VertexCoords(7).z)
            ' Vertex 11 x receives the label angle after AzimutToDirez has processed AzimutDim.
            ThpCAD.AzimutToDirez(AzimutDim)
            EntCAD.SetVertexX(11, AzimutDim)
        Else
            ' Here the angle is turned by half a turn later, so the start moves past the centre.
            ' With length 10 and width 4 it starts 7 units from vertex 1, and the side offset uses
            ' +PI/2.
            CDim.x = EntCAD.VertexCoords(1).x + (((EntCAD.VertexCoords(10).z / 2.0) + (dimStri.Width / 2.0F)) * (Math.Sin(AzimutDim)))
            CDim.y = EntCAD.VertexCoords(1).y + (((EntCAD.VertexCoords(10).z / 2.0) + (dimStri.Width / 2.0F)) * (Math.Cos(AzimutDim)))
            If dimStri.Width > EntCAD.VertexCoords(10).z Then
                CDim.x = EntCAD.VertexCoords(2).x
                CDim.y = EntCAD.VertexCoords(2).y
                Select Case EntCAD.Flags
                    Case 1
                        If EntCAD.VertexCoords(2).x < EntCAD.VertexCoords(1).x Then
                            CDim.x = EntCAD.VertexCoords(2).x - dimStri.Width
                        End If
                    Case 2
                        If EntCAD.VertexCoords(2).y < EntCAD.VertexCoords(1).y Then
                            CDim.y = EntCAD.VertexCoords(2).y - (dimStri.Width * 1.03F)
                        End If
                End Select
            End If
            Select Case EntCAD.VertexCoords(11).y
                Case 0
                    EntCAD.SetVertexX(9, CDim.x + (dimStri.Height * 1.03F) * Sin(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexY(9, CDim.y + (dimStri.Height * 1.03F) * Cos(AzimutDim + (PI / 2.0)))
                Case 1
                    EntCAD.SetVertexX(9, CDim.x + (dimStri.Height / 2.0F * 1.03F) * Sin(AzimutDim + (PI / 2.0)))
                    EntCAD.SetVertexY(9, CDim.y + (dimStri.Height / 2.0F * 1.03F) * Cos(AzimutDim + (PI / 2.0)))
                Case 2
                    EntCAD.SetVertexX(9, CDim.x)
                    EntCAD.SetVertexY(9, CDim.y)
            End Select
            EntCAD.SetVertexZ(9, EntCAD.VertexCoords(7).z)
            ' Subtract PI and wrap negative results into [0, 2*PI) before AzimutToDirez. For
            ' example, 3*PI/2 becomes PI/2.
            AzimutDim = AzimutDim - PI
            If AzimutDim < 0 Then AzimutDim = (PI * 2.0) + AzimutDim
            ThpCAD.AzimutToDirez(AzimutDim)
            EntCAD.SetVertexX(11, AzimutDim)
        End If

        ' The font is only needed for measuring, so it is disposed of here.
        FontQt.Dispose()

    End Sub

    ''' <summary>
    ''' Lays out a mark around base point vertex 2, with VertexCoords(0).x as the text height factor
    ''' and VertexCoords(0).y as marker size s. The font size is multiplied by the screen factor and
    ''' the measured sizes are divided by it, so dimPerc and dimAlt are in drawing units.
    ''' </summary>
    Sub CostruisciQuotaturaAltim(ByRef EntCAD As ZDimensionEntity, ByVal StriQt As String)
        Dim FontQt As Font
        Dim CharPTXT As Single
        Dim dimStri As SizeF
        Dim dimPerc As Single
        Dim dimAlt As Single
        dimStri = New SizeF
        CharPTXT = (EntCAD.VertexCoords(0).x * CharFact) * mCAD2DWindow.R2S2D.FattScreen
        FontQt = New Font(EntCAD.StriNomi, CharPTXT, FontStyle.Regular)
        dimStri = mCAD2DWindow.GBuffers.BufferGraphicPianta.MeasureString(StriQt, FontQt)
        dimPerc = dimStri.Width / mCAD2DWindow.R2S2D.FattScreen
        dimAlt = dimStri.Height / mCAD2DWindow.R2S2D.FattScreen
        FontQt.Dispose()
        ' TipoLin selects the marker shape. Values outside 1 to 4 leave the vertices untouched.
        Select Case EntCAD.TipoLin
            Case 1, 2
                ' For types 1 and 2, vertices 1, 4 and 3 sit s above the base at x+s, x and x-s.
                EntCAD.SetVertexX(1, EntCAD.VertexCoords(2).x + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexY(1, EntCAD.VertexCoords(2).y + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexZ(1, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(3, EntCAD.VertexCoords(2).x - (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexY(3, EntCAD.VertexCoords(2).y + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexZ(3, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(4, EntCAD.VertexCoords(2).x)
                EntCAD.SetVertexY(4, EntCAD.VertexCoords(2).y + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexZ(4, EntCAD.VertexCoords(2).z)
                ' Vertices 5 and 6 copy the vertex 1 just written, so this order must be kept.
                ' Vertex 6 is pushed right when the text is wider than 2s; with s=1 and text width
                ' 3 it moves by 1.
                EntCAD.SetVertexX(5, EntCAD.VertexCoords(1).x)
                EntCAD.SetVertexY(5, EntCAD.VertexCoords(1).y)
                EntCAD.SetVertexZ(5, EntCAD.VertexCoords(1).z)
                EntCAD.SetVertexX(6, EntCAD.VertexCoords(1).x)
                EntCAD.SetVertexY(6, EntCAD.VertexCoords(1).y)
                EntCAD.SetVertexZ(6, EntCAD.VertexCoords(1).z)
                If dimPerc > (EntCAD.VertexCoords(0).y * 2) Then
                    EntCAD.SetVertexX(6, (EntCAD.VertexCoords(1).x) + dimPerc - (EntCAD.VertexCoords(0).y * 2))
                End If
                ' Text anchor vertex 7 sits above vertex 3 by 1.1 times the text height.
                EntCAD.SetVertexX(7, EntCAD.VertexCoords(3).x)
                EntCAD.SetVertexY(7, EntCAD.VertexCoords(3).y + (dimAlt * 1.1))
                EntCAD.SetVertexZ(7, EntCAD.VertexCoords(3).z)
            Case 3, 4
                ' Types 3 and 4 form a cross centred on the base point, with arms of length s:
                ' right (1), down (3), up (4) and left (6). Vertex 5 is the centre, and the text
                ' sits half an arm up and right plus one text height.
                EntCAD.SetVertexX(1, EntCAD.VertexCoords(2).x + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexY(1, EntCAD.VertexCoords(2).y)
                EntCAD.SetVertexZ(1, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(3, EntCAD.VertexCoords(2).x)
                EntCAD.SetVertexY(3, EntCAD.VertexCoords(2).y - (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexZ(3, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(4, EntCAD.VertexCoords(2).x)
                EntCAD.SetVertexY(4, EntCAD.VertexCoords(2).y + (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexZ(4, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(5, EntCAD.VertexCoords(2).x)
                EntCAD.SetVertexY(5, EntCAD.VertexCoords(2).y)
                EntCAD.SetVertexZ(5, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(6, EntCAD.VertexCoords(2).x - (EntCAD.VertexCoords(0).y))
                EntCAD.SetVertexY(6, EntCAD.VertexCoords(2).y)
                EntCAD.SetVertexZ(6, EntCAD.VertexCoords(2).z)
                EntCAD.SetVertexX(7, EntCAD.VertexCoords(2).x + ((EntCAD).VertexCoords(0).y * 0.5))
                EntCAD.SetVertexY(7, EntCAD.VertexCoords(2).y + ((EntCAD).VertexCoords(0).y * 0.5) + dimAlt)
                EntCAD.SetVertexZ(7, EntCAD.VertexCoords(2).z)
        End Select
    End Sub

    ''' <summary>
    ''' Returns a numeric format pattern with nd decimal places for 0 to 8. Any other value,
    ''' negative included, falls back to two decimals.
    ''' </summary>
    Private Function PrecQuotatura(ByVal nd As Int16) As String
        Select Case nd
            Case 0
                PrecQuotatura = "0"
            Case 1
                PrecQuotatura = "0.0"
            Case 2
                PrecQuotatura = "0.00"
            Case 3
                PrecQuotatura = "0.000"
            Case 4
                PrecQuotatura = "0.0000"
            Case 5
                PrecQuotatura = "0.00000"
            Case 6
                PrecQuotatura = "0.000000"
            Case 7
                PrecQuotatura = "0.0000000"
            Case 8
                PrecQuotatura = "0.00000000"
            Case Else
                PrecQuotatura = "0.00"
        End Select
    End Function

    ''' <summary>
    ''' Splits the Stri text on the middle dot with estrai and reads the pieces from StrEstr. When
    ''' estrai returns 3, StrEstr(2) replaces the measured value entirely. When it returns 2,
    ''' StrEstr(0) and StrEstr(1) wrap the value as prefix and suffix; otherwise the value is shown
    ''' alone.
    ''' </summary>
    Function StringaQuotatura(ByVal EntCAD As Disegno) As String
        Dim iEstr As Int16
        iEstr = estrai("·", EntCAD.Stri)
        If iEstr = 3 Then
            StringaQuotatura = StrEstr(2)
        Else
            ' The value is VertexCoords(10).z, formatted with the decimal count held in
            ' VertexCoords(10).y. Convert.ToInt16 rounds a fractional count to the nearest
            ' integer.
            StringaQuotatura = MyOutFormat(EntCAD.VertexCoords(10).z, PrecQuotatura(Convert.ToInt16(EntCAD.VertexCoords(10).y)), 0)
            If iEstr = 2 Then StringaQuotatura = StrEstr(0) & StringaQuotatura & StrEstr(1)
        End If
    End Function

#End Region

End Class
