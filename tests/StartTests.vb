Imports ArcMap
Imports SolVES_V1

''' <summary>Each test starts its own host; the forms it leaves open and its home folders are
''' removed after it.</summary>
Public MustInherit Class UiTest
    Implements IDisposable

    ''' <summary>
    ''' Closes a snapshot of the open forms, because closing a form changes Application.OpenForms
    ''' while it is iterated. It then deletes every recorded home folder recursively and clears the
    ''' list, so a second Dispose deletes nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Homes.ForEach(Sub(home) Directory.Delete(home, True))
        Homes.Clear()
    End Sub

End Class

Public Class StartTests
    Inherits UiTest

    <Fact>
    Public Sub TheToolbarLoadsFourEnabledCommandsThatEachOpenTheirWindow()
        Dim host As ArcMapWindow = StartHost()
        ' The SolVES menu has three submenus, while the host exposes four commands in this order.
        Assert.Equal({"Project Setup", "Value Mapping", "Value Transfer Mapping"}, MenuItem(host, "SolVES").DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
        Assert.Equal({"New SolVES Project", "Ecosystem Services Social Values Model", "Value Mapping Model", "Value Transfer Mapping Model"}, host.Commands.Select(Function(c) c.Caption))
        Assert.All(host.Commands, Sub(c) Assert.True(c.Enabled))

        Dim title As String = Nothing
        ' Every dialog that appears is cancelled, and title keeps the title of the last one
        ' answered. The three model commands open forms rather than dialogs, and those forms must
        ' remain visible afterwards.
        Using answers As New Dialogs(Sub(dialog)
                                         title = dialog.Text
                                         Press(dialog, "Cancel_Button")
                                     End Sub)
            MenuItem(host, "SolVES", "Project Setup", "New SolVES Project").PerformClick()
            MenuItem(host, "SolVES", "Value Mapping", "Ecosystem Services Social Values Model").PerformClick()
            MenuItem(host, "SolVES", "Value Mapping", "Value Mapping Model").PerformClick()
            MenuItem(host, "SolVES", "Value Transfer Mapping", "Value Transfer Mapping Model").PerformClick()
            ' None of the four clicks may produce a message box.
            Assert.Empty(answers.Messages)
        End Using
        Assert.Equal("Project Setup", title)
        Assert.True(OpenForm(Of ESSVForm)().Visible)
        Assert.True(OpenForm(Of VMMForm)().Visible)
        Assert.True(OpenForm(Of ValTransForm)().Visible)
    End Sub

    <Fact>
    Public Sub ShowHelpShowsTheHelpOfTheLastClickedBoxAndHideHelpHidesIt()
        Dim host As ArcMapWindow = StartHost()
        MenuItem(host, "SolVES", "Value Mapping", "Ecosystem Services Social Values Model").PerformClick()
        MenuItem(host, "SolVES", "Value Mapping", "Value Mapping Model").PerformClick()
        MenuItem(host, "SolVES", "Value Transfer Mapping", "Value Transfer Mapping Model").PerformClick()
        ' Each record names a model form, its help toggle button, the model description box, a
        ' combo box and the help text tied to that combo box.
        For Each help In {New With {.Form = CType(OpenForm(Of ESSVForm)(), Form), .Button = "bt_help", .Model = "tb_Model", .Box = "cb_AttPref", .Text = "tb_attPref"},
                          New With {.Form = CType(OpenForm(Of VMMForm)(), Form), .Button = "btn_VMMHelp", .Model = "tb_model_VMM", .Box = "cb_ValType_VMM", .Text = "tb_ValType_VMM"},
                          New With {.Form = CType(OpenForm(Of ValTransForm)(), Form), .Button = "bt_help", .Model = "tb_Model_Tran", .Box = "cb_PubUse_Tran", .Text = "tb_pubUse_Tran"}}
            ' The sequence is: Show Help reveals the model description; pressing the combo box
            ' swaps it for that box's help; Hide Help hides both and restores the caption.
            Press(help.Form, help.Button)
            Assert.Equal("Hide Help", Find(Of Button)(help.Form, help.Button).Text)
            Assert.True(IsShown(help.Form, help.Model))
            Press(help.Form, help.Box)
            Assert.True(IsShown(help.Form, help.Text))
            Assert.False(IsShown(help.Form, help.Model))
            Press(help.Form, help.Button)
            Assert.Equal("Show Help", Find(Of Button)(help.Form, help.Button).Text)
            Assert.False(IsShown(help.Form, help.Text) OrElse IsShown(help.Form, help.Model))
        Next
    End Sub

    <Fact>
    Public Sub AChangeOfTheDocumentIsShownWhileTheWholeListingIsSelected()
        Dim host As ArcMapWindow = StartHost()
        ' The host is shown at a small size with the listing focused and all of its text selected.
        ' DoEvents processes pending messages so this state is in place before the document
        ' changes.
        host.Show()
        host.Size = New Drawing.Size(300, 90)
        host.Listing.Focus()
        host.Listing.SelectAll()
        Application.DoEvents()
        ' The map is renamed through the document and UpdateContents is called. The new name must
        ' reach the listing even though all of its text is selected.
        host.App.MxDocument.FocusMap.Name = "Changed Map"
        host.App.MxDocument.UpdateContents()
        Assert.Contains("Map: Changed Map", host.Listing.Text)
    End Sub

End Class
