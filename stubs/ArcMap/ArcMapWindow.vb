' ArcMap stand-in host, the start program: it creates the application object, loads the add-in's
' toolbar, resolves its items by ProgId into a menu bar, calls OnCreate(application) on every
' command at load and OnClick on a click, and shows the document as a plain listing.
Imports System.Threading
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI

Public Class ArcMapWindow
    Inherits Form
    Public ReadOnly App As New MxApplication
    Public ReadOnly Commands As New List(Of BaseCommand)
    Public ReadOnly MenuBar As New MenuStrip
    Public ReadOnly Listing As New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both,
                                                 .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}

    ''' <summary>Loads the add-in assembly and its toolbar, as ArcMap does at start.</summary>
    Public Sub New(ByVal addIn As String, ByVal toolbarProgId As String)
        Text = "ArcMap"
        Size = New Size(900, 650)
        Controls.Add(Listing)
        Controls.Add(MenuBar)
        MainMenuStrip = MenuBar
        RemoveHandler Application.ThreadException, AddressOf ReportError
        AddHandler Application.ThreadException, AddressOf ReportError
        Reflection.Assembly.Load(addIn)
        AddItems(MenuBar.Items, CType(CreateObject(toolbarProgId), BaseMenu))
        AddHandler App.MxDocument.Changed, AddressOf ShowDocument
        AddHandler App.VisibleChanged, Sub() Visible = App.Visible
        ShowDocument()
    End Sub

    ''' <summary>The selection is dropped first: Mono's TextBox fails to replace a selected text.</summary>
    Private Sub ShowDocument()
        Listing.Select(0, 0)
        Listing.Text = App.MxDocument.Listing()
    End Sub

    Private Sub AddItems(ByVal items As ToolStripItemCollection, ByVal menu As BaseMenu)
        For Each progId As String In menu.Items
            Dim item As Object = CreateObject(progId)
            If TypeOf item Is BaseMenu Then
                Dim submenu As New ToolStripMenuItem(CType(item, BaseMenu).Caption)
                items.Add(submenu)
                AddItems(submenu.DropDownItems, CType(item, BaseMenu))
            Else
                Dim command As BaseCommand = CType(item, BaseCommand)
                command.OnCreate(App)
                Commands.Add(command)
                Dim entry As New ToolStripMenuItem(command.Caption) With {.Enabled = command.Enabled}
                AddHandler entry.Click, Sub() command.OnClick()
                items.Add(entry)
            End If
        Next
    End Sub

    ''' <summary>An error that escapes a command is reported, and the host keeps running.</summary>
    Private Shared Sub ReportError(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        MessageBox.Show(e.Exception.ToString(), "ArcMap")
    End Sub

End Class

Module Program

    <STAThread>
    Sub Main()
        Application.Run(New ArcMapWindow("SolVES_V1", "SolVES_V1.SolVESToolbar"))
    End Sub

End Module
