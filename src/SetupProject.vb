' Provides a COM-registered ArcGIS command that opens the project setup dialog. OnCreate keeps the
' host application and enables the command only when the host is ArcMap. OnClick passes that
' application to the dialog and shows it modally, so OnCreate must have run first. The dialog
' instance is created with the command and reused on every click.
Imports System.Runtime.InteropServices

<ComClass(SetupProject.ClassId, SetupProject.InterfaceId, SetupProject.EventsId),
 ProgId("SolVES_V1.SetupProject")> _
Public NotInheritable Class SetupProject
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    Public Const ClassId As String = "3747a96e-70ed-42ff-9a3c-f955deb3e483"
    Public Const InterfaceId As String = "bdd1f5be-bb47-451e-aabf-fa10674bcb1c"
    Public Const EventsId As String = "57430e7b-cc10-4e23-971d-9f76286b2754"

    Private m_application As ESRI.ArcGIS.Framework.IApplication
    Private dlg As New ProjSetupDialog

    Public Sub New()
        MyBase.New()

        MyBase.m_category = ""  'localizable group text
        MyBase.m_caption = "New SolVES Project" 'localizable text
        MyBase.m_message = ""   'localizable text
        MyBase.m_toolTip = ""   'localizable text
        MyBase.m_name = "ProjectSetup_SetupProject" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

        ' Disable if it is not ArcMap
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()

        Try
            ' If OnCreate received a Nothing hook, m_application is still Nothing, and that is
            ' what Init receives.
            dlg.Init(m_application)
            dlg.ShowDialog()
        Catch e As System.Exception
            MsgBox("failed " & e.ToString())
        End Try


    End Sub

End Class
