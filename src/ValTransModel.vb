' Registers a COM-visible ArcMap command captioned "Value Transfer Mapping Model". When created,
' it stores the hook in the shared m_application that ValTransMap reads, and it is enabled only
' inside ArcMap; clicking it opens a new ValTransForm.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CartoUI
Imports System.Runtime.InteropServices
Imports esriArcMapUI = ESRI.ArcGIS.ArcMapUI


<ComClass(ValTransModel.ClassId, ValTransModel.InterfaceId, ValTransModel.EventsId)> _
<ProgId("SolVES_V1.ValTransModel")> _
Public NotInheritable Class ValTransModel
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Fixed GUIDs passed to ComClass; the command's COM identity depends on them.
    ''' </summary>
    Public Const ClassId As String = "326cc189-c40a-4d43-8e20-700f3fa81500"
    Public Const InterfaceId As String = "3703b8f3-496f-4f86-9021-691361f2ab9c"
    Public Const EventsId As String = "c4bb4914-2b6f-4bf3-bf90-b7c0a6471c38"

    Private pDoc As esriArcMapUI.IMxDocument

    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Value Transfer Mapping Model"
        MyBase.m_message = ""
        MyBase.m_toolTip = ""
        MyBase.m_name = "Models_ValueTransMapping"
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then
            m_application = hook
            pDoc = m_application.Document
            ' Only an ArcMap application hook enables the command; other hosts get it disabled,
            ' though m_application is still assigned.
            If TypeOf hook Is esriArcMapUI.IMxApplication Then 'if desktop application
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If

    End Sub

    Public Overrides Sub OnClick()
        Try
            ' Each click opens a new, non-modal form instance.
            Dim valTransForm As New ValTransForm 'Create instance of new form
            valTransForm.Show()

        Catch ex As Exception
            MsgBox("failed " & ex.ToString)
        End Try
    End Sub

End Class
