' ArcObjects stand-in: the COM font (stdole) and the esriSystem helpers that the add-in calls.
Imports System.Runtime.InteropServices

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

    ''' <summary>A class or interface id, as a "{guid}" or a ProgId. A ProgId must be registered,
    ''' here the ProgId attribute of a stand-in class; any other throws, as in the registry.</summary>
    Public Class UID
        Private id As Object

        Public Property Value As Object
            Get
                Return id
            End Get
            Set(ByVal newValue As Object)
                Dim text As String = CStr(newValue)
                If Not text.StartsWith("{") AndAlso Not GetType(UID).Assembly.GetTypes().Any(Function(t) t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute)().Any(Function(a) String.Equals(a.Value, text, StringComparison.OrdinalIgnoreCase))) Then
                    Throw New COMException("Invalid class string " & text)
                End If
                id = newValue
            End Set
        End Property
    End Class

    Public Interface IName
        Function Open() As Object
    End Interface

End Namespace
