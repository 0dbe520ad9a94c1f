' An ArcMap command, exposed to COM, that opens a new VMMForm window on each click. OnCreate
' receives the host, keeps it and its document, and enables the command only when the host is
' ArcMap. OnClick creates and shows the form, reporting any exception in a message box.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
<ComClass(ValueMappingModel.ClassId, ValueMappingModel.InterfaceId, ValueMappingModel.EventsId),
ProgId("SolVES_V1.ValueMappingModel")>
Public NotInheritable Class ValueMappingModel
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These three GUIDs give the COM registration its identity; changing them makes it a different
    ''' COM class for clients.
    ''' </summary>
    Public Const ClassId As String = "52caae4f-603f-4667-9070-15ca2f61d487"
    Public Const InterfaceId As String = "9c811802-3eab-4556-b84d-fca8a65339d4"
    Public Const EventsId As String = "6cdc73e0-670c-467e-9b9b-2b9044bdaebf"
#End Region

    Dim pDoc As IMxDocument
    Dim m_application As IApplication

    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Value Mapping Model" 'localizable string
        MyBase.m_message = ""  'localizable string
        MyBase.m_toolTip = "" 'localizable string
        MyBase.m_name = "Models_ValueMapping" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' The hook is cast before the ArcMap check, so any host reaching here must support
            ' IApplication.
            m_application = CType(hook, IApplication)
            'Get the IMxDocument interface
            pDoc = CType(m_application.Document, IMxDocument) 'Dynamic Cast

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub
    Public Overrides Sub OnClick()
        Try
            Dim frm As VMMForm

            ' A fresh form per click means repeated clicks open separate windows; Show returns at
            ' once without waiting for the form to close.
            frm = New VMMForm()
            frm.Show()

        Catch ex As Exception
            MsgBox("failed " & ex.ToString)
        End Try

    End Sub

End Class
