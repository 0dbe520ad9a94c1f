' A COM-registered ArcMap menu captioned "Value Transfer Mapping" whose single item is added in
' the constructor.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses

<ComClass(ValueTrans.ClassId, ValueTrans.InterfaceId, ValueTrans.EventsId)> _
<ProgId("SolVES_V1.ValueTrans")> _
Public NotInheritable Class ValueTrans
    Inherits BaseMenu

#Region "COM GUIDs"
    Public Const ClassId As String = "fc5f4707-53f4-4305-ab5c-5cb321139770"
    Public Const InterfaceId As String = "8ad24fd6-49aa-4fe5-8b66-f2562426febc"
    Public Const EventsId As String = "336541ca-b726-49e0-8f28-520ac374b08e"
#End Region

    Public Sub New()
        MyBase.New()

        ' The item is looked up by ProgId, so this string must match that command's registered
        ' ProgId exactly.
        MyBase.AddItem("SolVES_V1.ValTransModel")

    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Value Transfer Mapping"
        End Get
    End Property

    ''' <summary>
    ''' Name identifies the menu internally, separate from the displayed Caption.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "ValueTrans"
        End Get
    End Property
End Class
