' ArcObjects stand-in: the ArcMap application and document, and the ADF base classes of the
' add-in's commands and menus. The document holds maps, page layout and graphs; its Listing is
' what the stand-in host shows and what SaveAsDocument writes.
Imports System.IO
Imports System.Text
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.Framework

    Public Interface IDocument
    End Interface

    Public Interface IApplication
        ReadOnly Property Document As IDocument
        Property Visible As Boolean
        Sub SaveAsDocument(ByVal saveAsPath As String, ByVal saveAsCopy As Boolean)
    End Interface

End Namespace

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IMxApplication
    End Interface

    Public Interface IContentsView
        Sub Refresh(ByVal Item As Object)
    End Interface

    Public Interface IMxDocument
        ReadOnly Property FocusMap As IMap
        ReadOnly Property PageLayout As IPageLayout
        Property ActiveView As IActiveView
        ReadOnly Property Maps As IMaps
        Sub UpdateContents()
        ReadOnly Property CurrentContentsView As IContentsView
        ReadOnly Property ContentsView(ByVal Index As Integer) As IContentsView
    End Interface

    ''' <summary>The running ArcMap application.</summary>
    Public Class MxApplication
        Implements IApplication, IMxApplication
        Friend Shared Current As MxApplication
        Private shown As Boolean = True
        Public ReadOnly Property MxDocument As New MxDocument
        Public Event VisibleChanged As EventHandler

        Public Sub New()
            Current = Me
        End Sub

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return MxDocument
            End Get
        End Property

        Public Property Visible As Boolean Implements IApplication.Visible
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub SaveAsDocument(ByVal saveAsPath As String, ByVal saveAsCopy As Boolean) Implements IApplication.SaveAsDocument
            ' Writes the plain-text Listing to the path instead of an .mxd map document, and
            ' saveAsCopy is ignored; ArcMap's SaveAsDocument writes a real map document.
            File.WriteAllText(Geodatabase.GdbPath.Resolve(saveAsPath), MxDocument.Listing())
        End Sub
    End Class

    Public Class MxDocument
        Implements IDocument, IMxDocument, IDataGraphCollection, IContentsView, IMaps
        Friend ReadOnly MapList As New List(Of Map)
        Friend ReadOnly Layout As PageLayout
        Friend ReadOnly Graphs As New List(Of IDataGraphT)
        Private view As IActiveView
        Public Event Changed As EventHandler

        Public Sub New()
            Layout = New PageLayout(Me)
            Dim first As New Map(Me) With {.Name = "Layers"}
            MapList.Add(first)
            Layout.AddElement(New MapFrame With {.Map = first}, 0)
            Layout.FocusMap = first
            view = first
        End Sub

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return Layout.FocusMap
            End Get
        End Property

        Public ReadOnly Property PageLayout As IPageLayout Implements IMxDocument.PageLayout
            Get
                Return Layout
            End Get
        End Property

        ''' <summary>A map set as the active view becomes the focus map.</summary>
        Public Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return view
            End Get
            Set(ByVal value As IActiveView)
                view = value
                If TypeOf value Is IMap Then Layout.FocusMap = CType(value, IMap)
                OnChanged()
            End Set
        End Property

        Public ReadOnly Property Maps As IMaps Implements IMxDocument.Maps
            Get
                Return Me
            End Get
        End Property

        Public Function Create() As IMap Implements IMaps.Create
            Return New Map(Me) With {.Name = "New Data Frame"}
        End Function

        Public Sub Add(ByVal Map As IMap) Implements IMaps.Add
            MapList.Add(CType(Map, Map))
        End Sub

        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
            OnChanged()
        End Sub

        Public ReadOnly Property CurrentContentsView As IContentsView Implements IMxDocument.CurrentContentsView
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ContentsView(ByVal Index As Integer) As IContentsView Implements IMxDocument.ContentsView
            Get
                ' Any Index returns this same document, unlike ArcMap, where each index gives a
                ' different contents view.
                Return Me
            End Get
        End Property

        Public Sub Refresh(ByVal Item As Object) Implements IContentsView.Refresh
            ' Item is ignored and the whole listing is redrawn through Changed, while ArcMap
            ' refreshes the contents view for that item.
            OnChanged()
        End Sub

        Public Sub AddDataGraph(ByVal pDataGraph As IDataGraphT) Implements IDataGraphCollection.AddDataGraph
            Graphs.Add(pDataGraph)
        End Sub

        Public Sub RemoveAllDataGraphs() Implements IDataGraphCollection.RemoveAllDataGraphs
            Graphs.Clear()
        End Sub

        ''' <summary>The document as plain text: maps with their layers and tables, then the page
        ''' layout's elements.</summary>
        Public Function Listing() As String
            Dim text As New StringBuilder
            For Each m As Map In MapList
                text.AppendLine("Map: " & m.Name & If(m Is Layout.FocusMap, " (focus)", ""))
                If m.Extent IsNot Nothing Then text.AppendLine("  Extent: " & PageElement.Place(m.Extent))
                For i As Integer = 0 To m.LayerCount - 1
                    text.AppendLine("  Layer: " & m.Layer(i).Name & CType(m.Layer(i), IDescribed).Describe())
                Next
                For i As Integer = 0 To m.StandaloneTableCount - 1
                    text.AppendLine("  Table: " & m.StandaloneTable(i).Name)
                Next
            Next
            text.AppendLine("Page layout" & Layout.PageSize)
            For Each element As PageElement In Layout.Elements
                text.AppendLine("  " & element.Describe() & " at " & PageElement.Place(element.Geometry))
            Next
            text.AppendLine("Graphs in the document: " & Graphs.Count)
            Return text.ToString()
        End Function
    End Class

    Public Interface IDataGraphWindow2
        Sub PutPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer)
        Property DataGraphBase As IDataGraphT
        Property Application As IApplication
        Sub Show(ByVal bShow As Boolean)
    End Interface

    ''' <summary>A graph's floating window; it keeps its graph, position and visibility.</summary>
    Public Class DataGraphWindow
        Implements IDataGraphWindow2
        Public Position As Drawing.Rectangle
        Public Shown As Boolean
        Public Property DataGraphBase As IDataGraphT Implements IDataGraphWindow2.DataGraphBase
        Public Property Application As IApplication Implements IDataGraphWindow2.Application

        Public Sub PutPosition(ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) Implements IDataGraphWindow2.PutPosition
            Position = Drawing.Rectangle.FromLTRB(Left, Top, Right, Bottom)
        End Sub

        Public Sub Show(ByVal bShow As Boolean) Implements IDataGraphWindow2.Show
            ' Only the flag is recorded and no window appears, whereas ArcMap actually shows or
            ' hides the data graph window.
            Shown = bShow
        End Sub
    End Class

    Public Class DataGraphWindowClass
        Inherits DataGraphWindow
    End Class

End Namespace

Namespace ESRI.ArcGIS.ADF.BaseClasses

    Public MustInherit Class BaseCommand
        Protected m_category As String
        Protected m_caption As String
        Protected m_message As String
        Protected m_toolTip As String
        Protected m_name As String
        Protected m_enabled As Boolean = True

        Public MustOverride Sub OnCreate(ByVal hook As Object)

        Public Overridable Sub OnClick()
        End Sub

        Public Overridable ReadOnly Property Caption As String
            Get
                Return m_caption
            End Get
        End Property

        Public Overridable ReadOnly Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
        End Property
    End Class

    ''' <summary>A menu or toolbar: its items are ProgIds, in the order added.</summary>
    Public MustInherit Class BaseMenu
        Public ReadOnly Items As New List(Of String)

        Public Sub AddItem(ByVal itemID As String)
            Items.Add(itemID)
        End Sub

        Public MustOverride ReadOnly Property Caption As String
        Public MustOverride ReadOnly Property Name As String
    End Class

    Public MustInherit Class BaseToolbar
        Inherits BaseMenu
    End Class

End Namespace
