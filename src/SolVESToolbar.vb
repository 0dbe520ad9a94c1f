' Defines a COM-registered ArcGIS toolbar whose constructor adds one item, the menu named by its
' ProgID string. The two read-only properties give the toolbar's display caption and its internal
' name.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses

<ComClass(SolVESToolbar.ClassId, SolVESToolbar.InterfaceId, SolVESToolbar.EventsId),
 ProgId("SolVES_V1.SolVESToolbar")> _
Public NotInheritable Class SolVESToolbar
	Inherits BaseToolbar
#Region "COM GUIDs"
    Public Const ClassId As String = "c0b703bf-48bb-4954-954f-f33dee7c8db1"
    Public Const InterfaceId As String = "d849df87-01e6-477c-bb86-22d4288b6b95"
    Public Const EventsId As String = "48c729d7-8b91-456a-a4ce-3cea4d49794d"
#End Region

	Public Sub New()
        ' The item is referred to by a ProgID string rather than by a type.
        AddItem("SolVES_V1.ESSVBaseMenu")
    End Sub

	Public Overrides ReadOnly Property Caption() As String
		Get
			Caption = "SolVES Toolbar 1"
		End Get
	End Property

	Public Overrides ReadOnly Property Name() As String
		Get
			Name = "SolVESToolbar"
		End Get
	End Property
End Class
