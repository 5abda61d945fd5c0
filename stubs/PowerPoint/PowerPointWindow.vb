' Stand-in for PowerPoint's window: the command bars that add-ins added, the slides' shapes (the
' one selected in the list is ActiveWindow.Selection) and a Save button.
Imports System.Windows.Forms
Imports Extensibility
Imports Microsoft.Office.Interop

Public Class PowerPointWindow
    Inherits Form
    Private ReadOnly app As PowerPoint.Application
    Private ReadOnly shapes As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly shapeList As List(Of PowerPoint.Shape)
    Private WithEvents refreshTimer As New Timer With {.Interval = 500, .Enabled = True}

    Public Sub New(app As PowerPoint.Application, addIn As IDTExtensibility2)
        Me.app = app
        Text = "PowerPoint " & app.ActivePresentation.FullName
        Size = New Drawing.Size(500, 400)
        Controls.Add(shapes)
        Dim bars As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        ' The bars and buttons are read only once, so a bar added, hidden or removed later leaves
        ' the window unchanged, unlike PowerPoint.
        For Each bar In app.CommandBars.Where(Function(b) b.Visible)
            bars.Controls.Add(New Label With {.Text = bar.Name, .AutoSize = True})
            For Each control In bar.Controls
                Dim button As New Button With {.Text = control.Caption, .AutoSize = True}
                AddHandler button.Click, Sub() control.Execute()
                bars.Controls.Add(button)
            Next
        Next
        Controls.Add(bars)
        Dim save As New Button With {.Text = "Save", .Dock = DockStyle.Bottom}
        AddHandler save.Click, Sub() app.ActivePresentation.Save()
        Controls.Add(save)

        shapeList = app.ActivePresentation.Slides.SelectMany(Function(slide) slide.Shapes).ToList()
        shapes.Items.AddRange(shapeList.Select(AddressOf Describe).ToArray())
        AddHandler shapes.SelectedIndexChanged, Sub() app.ActiveWindow.Selection.Shape = shapeList(shapes.SelectedIndex)
        AddHandler FormClosed, Sub()
                                   addIn.OnBeginShutdown(Nothing)
                                   addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
                               End Sub
    End Sub

    Private Function Describe(shape As PowerPoint.Shape) As String
        Return "slide " & app.ActivePresentation.Slides.First(Function(slide) slide.Shapes.Contains(shape)).SlideIndex & ": " & shape.Name
    End Function

    ''' <summary>Keeps the list current when the add-in renames a shape.</summary>
    Private Sub refreshTimer_Tick(sender As Object, e As EventArgs) Handles refreshTimer.Tick
        For i = 0 To shapeList.Count - 1
            Dim label = Describe(shapeList(i))
            If CStr(shapes.Items(i)) <> label Then shapes.Items(i) = label
        Next
    End Sub
End Class
