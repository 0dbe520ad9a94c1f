Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

<ComClass("918dc755-4e17-4318-8ea7-1822bebaa249", "405f436a-0845-472d-ab73-734727cbdd9e", "ae41a25b-197f-48cd-bba9-8a7ea92eb8c2")> _
<ProgId("SolVES_V1.ESSVModel")> _
Public NotInheritable Class ESSVModel
    Inherits BaseCommand

#Region "COM GUIDs"
    'These GUIDs provide the COM identity for this class 
    'and its COM interfaces. If you change them, existing 
    'clients will no longer be able to access the class.
    Public Const ClassId As String = "918dc755-4e17-4318-8ea7-1822bebaa249"
    Public Const InterfaceId As String = "405f436a-0845-472d-ab73-734727cbdd9e"
    Public Const EventsId As String = "ae41a25b-197f-48cd-bba9-8a7ea92eb8c2"
#End Region

    Private pDoc As IMxDocument
    ''' <summary>
    ''' Hides GlobalMod's m_application inside this class, so OnCreate sets only this field, not the
    ''' shared one.
    ''' </summary>
    Private m_application As IApplication

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        MyBase.New()

        m_category = "" 'localizable text
        m_caption = "Ecosystem Services Social Values Model"  'localizable text 
        m_message = "" 'localizable text
        m_toolTip = "" 'localizable text
        m_name = "modelsmenu_essvModel" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try

        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook, pDoc stays Nothing and m_enabled is left unchanged.
        If Not hook Is Nothing Then
            ' CType throws InvalidCastException if hook does not implement IApplication.
            m_application = CType(hook, IApplication)

            pDoc = CType(m_application.Document, IMxDocument)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim supportF As New support

        'shows the form for the model
        Dim formESSV As New ESSVForm
        Try
            ' Show is modeless, so OnClick returns at once and each click opens another ESSVForm
            ' window.
            formESSV.Show()

        Catch ex As Exception
            ' Only Show is guarded; an exception from the ESSVForm constructor above leaves
            ' OnClick unhandled.
            MsgBox("failed " & ex.ToString)

        End Try

    End Sub

End Class
