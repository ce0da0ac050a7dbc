Namespace CubeDoc.Types

    Public Class Layer
        Public Nome As String = ""
        Public Colore As Integer = 7
        Public Tipo_linea As Integer
        Public LineTypeScale As Double = 1
        Public Spessore As Integer = 1
        Public Visibile As Boolean = True
        Public Bloccato As Boolean
        Public No_print As Boolean
        ''' <summary>Hide the names / the symbols of the points on this layer.</summary>
        Public NomiOFF As Boolean
        Public SimbOFF As Boolean

        Public Sub New()
        End Sub

        Public Sub New(owner As CubeLayers)
        End Sub

        Public Function IsDeleted() As Boolean
            Return Nome = ""
        End Function

        Public Function Clone() As Layer
            Return CType(MemberwiseClone(), Layer)
        End Function
    End Class

    ''' <summary>A line type: Pattern holds dash and gap lengths; TipoRacc the end style 0..3.</summary>
    Public Class TipoLinea
        Public Tipo As Integer
        Public Nome As String = ""
        Public Pattern As Single() = New Single() {}
        Public MultiCaps As Boolean
        Public TipoRacc As Short
    End Class

    Public Class ListBoxItemWithID
        Public Text As String
        Public ID As Integer

        Public Sub New(text As String, id As Integer)
            Me.Text = text
            Me.ID = id
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A raster image placed in the plan: Origine is its lower-left corner, FattScala* the size of a pixel.</summary>
    Public Class RasterImage
        Public Layer As Short
        Public FileRaster As String = ""
        Public Origine As co3d
        Public FattScalaX As Double = 1
        Public FattScalaY As Double = 1
        Public TraspON As Boolean
        Public TraspColor As Color
        Public PaletteByLayer As Boolean
        Public IsModified As Boolean
        <Xml.Serialization.XmlIgnore> Public Bmp As Bitmap
    End Class

End Namespace
