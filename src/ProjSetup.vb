Imports System.Runtime.InteropServices

''' <summary>
''' The ComClass GUIDs repeat the constants below and must be kept in step with them.
''' </summary>
<ProgId("SolVES_V1.ProjSetup")> _
<ComClass("6c638857-68b6-4d12-98bb-69773f5a294e", "e3a151d3-2e74-4a72-a783-1c928e21fb7f", "4b7a7bfc-990b-416c-8b8d-d974b618fe28")> _
Public NotInheritable Class ProjSetup
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6c638857-68b6-4d12-98bb-69773f5a294e"
    Public Const InterfaceId As String = "e3a151d3-2e74-4a72-a783-1c928e21fb7f"
    Public Const EventsId As String = "4b7a7bfc-990b-416c-8b8d-d974b618fe28"
#End Region



    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()

        ' The only item; the string must equal the ProgId of the command class it shows.
        AddItem("SolVES_V1.SetupProject")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Project Setup"
        End Get
    End Property

    ''' <summary>
    ''' Differs from this class's ProgId "SolVES_V1.ProjSetup"; the two are separate identifiers.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "ProjectSetup"
        End Get
    End Property
End Class
