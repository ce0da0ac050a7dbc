Namespace AppShared

    ''' <summary>
    ''' The 256-colour drawing palette (AutoCAD colour index layout: 1-9 basic colours, 10-249 hues
    ''' in 24 steps of 15 degrees with five shades each, 250-255 greys).
    ''' </summary>
    Public Class GlobalColorTable

        ''' <summary>
        ''' Built once when the class is first used. LoadColorTableFromFile assigns a new array, so
        ''' code that kept an earlier reference keeps the old colours. Reads through this field or
        ''' the nested property see the new ones.
        ''' </summary>
        Public Shared ColorTable() As Color = TabellaStandard()

        ''' <summary>The files also reach the palette as GlobalColorTable.GlobalColorTable.ColorTable: the same array.</summary>
        Public Class GlobalColorTable
            Public Shared ReadOnly Property ColorTable As Color()
                Get
                    ' Reads the outer field on every call, so it follows whatever array
                    ' LoadColorTableFromFile has put in place.
                    Return AppShared.GlobalColorTable.ColorTable
                End Get
            End Property
        End Class

        ''' <summary>Resets the palette; entry 7 (the drawing colour) is white on background 0 and black on any other.</summary>
        Public Shared Sub LoadColorTableFromFile(ByVal sfondo As Short)
            ' Rebuilding first undoes any earlier change to entry 7 before it is set again.
            ColorTable = TabellaStandard()
            ColorTable(7) = If(sfondo = 0, Color.White, Color.Black)
        End Sub

        Private Shared Function TabellaStandard() As Color()
            Dim t(255) As Color
            Dim base() As Color = {Color.Black, Color.Red, Color.Yellow, Color.Lime, Color.Cyan, Color.Blue, Color.Magenta,
                                   Color.White, Color.FromArgb(128, 128, 128), Color.FromArgb(192, 192, 192)}
            base.CopyTo(t, 0)
            Dim livelli() As Double = {1.0, 0.65, 0.5, 0.3, 0.15}
            For i As Integer = 10 To 249
                ' Each hue takes ten indices and each shade two. For example, i = 11 gives hue 0
                ' and shade 1.0 (v = 255), and being odd it gives minimo 127.5, so DaTinta returns
                ' (255, 127, 127); i = 10 gives pure red.
                Dim h As Double = ((i - 10) \ 10) * 15.0
                Dim v As Double = 255 * livelli(((i - 10) Mod 10) \ 2)
                Dim minimo As Double = If((i Mod 2) = 1, v / 2, 0)
                t(i) = DaTinta(h, v, minimo)
            Next
            Dim grigi() As Integer = {51, 80, 105, 130, 190, 255}
            For i As Integer = 0 To 5
                t(250 + i) = Color.FromArgb(grigi(i), grigi(i), grigi(i))
            Next
            Return t
        End Function

        ''' <summary>
        ''' Walks the colour wheel in six 60-degree sectors, moving one channel between minimo and
        ''' massimo by the fraction f. For example, h = 15 with massimo 255 and minimo 0 gives
        ''' sector 0, f = 0.25, and the colour (255, 63, 0).
        ''' </summary>
        Private Shared Function DaTinta(ByVal h As Double, ByVal massimo As Double, ByVal minimo As Double) As Color
            Dim settore As Integer = CInt(Math.Floor(h / 60)) Mod 6
            Dim f As Double = h / 60 - Math.Floor(h / 60)
            Dim su As Double = minimo + (massimo - minimo) * f
            Dim giu As Double = massimo - (massimo - minimo) * f
            Dim r, g, b As Double
            Select Case settore
                Case 0 : r = massimo : g = su : b = minimo
                Case 1 : r = giu : g = massimo : b = minimo
                Case 2 : r = minimo : g = massimo : b = su
                Case 3 : r = minimo : g = giu : b = massimo
                Case 4 : r = su : g = minimo : b = massimo
                Case Else : r = massimo : g = minimo : b = giu
            End Select
            ' Fix drops the fraction, so 127.5 and 63.75 become 127 and 63.
            Return Color.FromArgb(CInt(Fix(r)), CInt(Fix(g)), CInt(Fix(b)))
        End Function

    End Class

End Namespace
