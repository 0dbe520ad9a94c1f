Imports System.Runtime.InteropServices

''' <summary>
''' The ComClass GUIDs repeat the constants below and must be kept in step with them.
''' </summary>
<ComClass("b9ac19b2-eca7-4b62-ae36-565e56ee2dd2", "5ab0a854-4996-4acd-9378-673f55ace37c", "0f93dc09-51d0-4304-96de-796b5a61dc4b")> _
<ProgId("SolVES_V1.ModelsMenu")> _
Public NotInheritable Class ModelsMenu
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu

#Region "COM GUIDs"
    'These GUIDs provide the COM identity for this class 
    'and its COM interfaces. If you change them, existing 
    'clients will no longer be able to access the class.
    Public Const ClassId As String = "b9ac19b2-eca7-4b62-ae36-565e56ee2dd2"
    Public Const InterfaceId As String = "5ab0a854-4996-4acd-9378-673f55ace37c"
    Public Const EventsId As String = "0f93dc09-51d0-4304-96de-796b5a61dc4b"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()
        ' Each string is the ProgId of a command class, such as "SolVES_V1.ESSVModel"; items
        ' appear in the order added.
        AddItem("SolVES_V1.ESSVModel")
        AddItem("SolVES_V1.ValueMappingModel")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Value Mapping"
        End Get
    End Property

    ''' <summary>
    ''' Identifier for the menu, separate from the displayed Caption.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "ModelsMenu"
        End Get
    End Property

End Class
