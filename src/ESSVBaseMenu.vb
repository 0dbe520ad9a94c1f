Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices


<ComClass(ESSVBaseMenu.ClassId, ESSVBaseMenu.InterfaceId, ESSVBaseMenu.EventsId), ProgId("SolVES_V1.ESSVBaseMenu")> _
Public NotInheritable Class ESSVBaseMenu
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu

#Region "COM GUIDs"
    ''' <summary>
    ''' ClassId is the class's COM id, the first argument of ComClass. COM registration is keyed on
    ''' it, so changing it needs re-registration.
    ''' </summary>
    Public Const ClassId As String = "7ef852d3-1f8d-44b9-b485-e056069d8254"
    Public Const InterfaceId As String = "fd20cc07-726c-47b0-8f27-9467eb46d8fa"
    Public Const EventsId As String = "f9d3cdb1-920d-4a05-b3a4-46c8a468d1b4"
#End Region

    Private Const MyName As String = "ESSVBaseMenu"

#Region "Class Constructor"
    ''' <summary>
    ''' Constructor for the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        'Load all elements into the menu
        MyBase.AddItem("SolVES_V1.ProjSetup")
        ' Items are added by ProgID, and the order of these calls sets their order on the menu.
        MyBase.AddItem("SolVES_V1.ModelsMenu")
        MyBase.AddItem("SolVES_V1.ValueTrans")
    End Sub
#End Region

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "SolVES"
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return MyName
        End Get
    End Property
End Class
