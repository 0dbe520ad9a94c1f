' ArcObjects stand-in: colours and symbols. They hold what they are given; nothing is drawn.
Namespace ESRI.ArcGIS.Display

    Public Interface IColor
        Property RGB As Integer
        Property Transparency As Byte
    End Interface

    Public Class RgbColor
        Implements IColor
        Public Property RGB As Integer Implements IColor.RGB
        Public Property Transparency As Byte = 255 Implements IColor.Transparency

        ''' <summary>"#RRGGBB"; RGB holds red in its lowest byte.</summary>
        Friend Shared Function Describe(ByVal color As IColor) As String
            Return String.Format("#{0:X2}{1:X2}{2:X2}", color.RGB And 255, (color.RGB >> 8) And 255, (color.RGB >> 16) And 255)
        End Function
    End Class

    Public Class RgbColorClass
        Inherits RgbColor
    End Class

    Public Interface ISymbol
    End Interface

    ''' <summary>
    ''' This stub defines only the centre value; the real enumeration also has left, right and full
    ''' alignment.
    ''' </summary>
    Public Enum esriTextHorizontalAlignment
        esriTHACenter = 1
    End Enum

    Public Interface ITextSymbol
        Inherits ISymbol
        Property Font As stdole.IFontDisp
        Property Color As IColor
        Property HorizontalAlignment As esriTextHorizontalAlignment
    End Interface

    Public Interface IFormattedTextSymbol
        Inherits ITextSymbol
    End Interface

    Public Class TextSymbol
        Implements IFormattedTextSymbol
        Public Property Font As stdole.IFontDisp = New stdole.StdFont Implements ITextSymbol.Font
        Public Property Color As IColor = New RgbColor Implements ITextSymbol.Color
        Public Property HorizontalAlignment As esriTextHorizontalAlignment Implements ITextSymbol.HorizontalAlignment
    End Class

    Public Class TextSymbolClass
        Inherits TextSymbol
    End Class

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Width As Double
    End Interface

    Public Interface ILineProperties
    End Interface

    Public Class CartographicLineSymbol
        Implements ILineSymbol, ILineProperties
        Public Property Color As IColor Implements ILineSymbol.Color
        Public Property Width As Double = 1 Implements ILineSymbol.Width
    End Class

    Public Enum esriSimpleFillStyle
        esriSFSHollow = 1
    End Enum

    Public Interface ISimpleFillSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Outline As ILineSymbol
        Property Style As esriSimpleFillStyle
    End Interface

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property Color As IColor Implements ISimpleFillSymbol.Color
        Public Property Outline As ILineSymbol = New CartographicLineSymbol Implements ISimpleFillSymbol.Outline
        Public Property Style As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
    End Class

    Public Interface ICharacterMarkerSymbol
        Inherits ISymbol
        Property CharacterIndex As Integer
    End Interface

    Friend Class CharacterMarkerSymbol
        Implements ICharacterMarkerSymbol
        Public Property CharacterIndex As Integer = 33 Implements ICharacterMarkerSymbol.CharacterIndex
    End Class

    Public Interface IScreenDisplay
    End Interface

    Friend Class ScreenDisplay
        Implements IScreenDisplay
    End Class

End Namespace
