' ArcObjects stand-in: the COM font (stdole) and the esriSystem helpers that the add-in calls.
Namespace stdole

    Public Interface IFontDisp
        Property Name As String
        Property Size As Decimal
        Property Bold As Boolean
    End Interface

    Public Class StdFont
        Implements IFontDisp
        Public Property Name As String = "Arial" Implements IFontDisp.Name
        Public Property Size As Decimal = 10 Implements IFontDisp.Size
        Public Property Bold As Boolean Implements IFontDisp.Bold
    End Class

End Namespace

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IPropertySet
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
    End Interface

    Public Class PropertySet
        Implements IPropertySet
        Friend ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            Values(Name) = Value
        End Sub
    End Class

    ''' <summary>A class or interface id, as a "{guid}" or a ProgId.</summary>
    Public Class UID
        Public Property Value As Object
    End Class

    Public Interface IName
        Function Open() As Object
    End Interface

End Namespace
