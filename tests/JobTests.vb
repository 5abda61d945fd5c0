Imports System.Reflection
Imports System.Windows.Forms
Imports Extensibility
Imports Microsoft.Office.Interop
Imports Xunit

''' <summary>
''' One test for each job in JOBS.md. Each runs in an AppDomain of its own, as PowerPoint loads the
''' add-in, with the stand-in PowerPoint holding a fresh presentation: slide 1 with the new chart
''' "Object 2", slide 2 with the chart "Diagramm1", linked to the sheet Umsatz, and "Rechteck 3".
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Shared fields live per AppDomain, and every test runs in a fresh domain, so each test starts
    ''' with no application and no add-in.
    ''' </summary>
    Private Shared app As PowerPoint.Application
    Private Shared addIn As Connect
    ''' <summary>
    ''' The workbook whose sheets Umsatz and Kosten the tests read; a sheet name it doesn't have,
    ''' such as Fehlt, is used to make a refresh fail.
    ''' </summary>
    Private Shared ReadOnly xls As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "Daten.xls")

    <Fact> Sub Load()
        InAddInDomain(Sub()
            Open("en-US")
            addIn = CreateObject("SelneVel.Connect")
            addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
            ' The bar must not exist yet after OnConnection at startup; it appears only once
            ' OnStartupComplete has run.
            Assert.Empty(app.CommandBars)
            addIn.OnStartupComplete(Nothing)
            Dim bar = app.CommandBars("SelneVel")
            Assert.True(bar.Visible)
            Assert.Equal(Microsoft.Office.Core.MsoBarPosition.msoBarTop, bar.Position)
            ' The order matters: Definition carries the tag CallatorUpd1 and the refresh button
            ' CallatorUpd2, and the Click helper finds the buttons by these tags.
            Assert.Equal({"Definition|CallatorUpd1", "Chart data refresh|CallatorUpd2"}, bar.Controls.Select(Function(b) b.Caption & "|" & b.Tag))
            addIn.OnBeginShutdown(Nothing)
            ' A second load in the same domain reuses the running Application and only swaps the
            ' presentation and the UI culture, which the stub LanguageSettings passes on as its
            ' LCID.
            Open("de-DE")
            addIn = CreateObject("SelneVel.Connect")
            addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
            addIn.OnStartupComplete(Nothing)
            ' An Integer index goes to the zero-based List indexer, not to the caption indexer, so
            ' this is the second button, the refresh one.
            Assert.Equal("Daten aktualisieren", app.CommandBars("SelneVel").Controls(1).Caption)
        End Sub)
    End Sub

    <Fact> Sub Unload()
        InAddInDomain(Sub()
            Start()
            Dim bar = app.CommandBars("SelneVel")
            Assert.Same(app, addIn.GetPowerPointApp())
            addIn.OnBeginShutdown(Nothing)
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
            Assert.Empty(app.CommandBars)
            ' The bar was taken before disconnecting, so its own controls can still be checked
            ' after it has left CommandBars.
            Assert.Empty(bar.Controls)
            Assert.Null(addIn.GetPowerPointApp())
            ' Loaded later by the user, the bar is built at once; unloaded by the user, it goes.
            addIn.OnConnection(app, ext_ConnectMode.ext_cm_AfterStartup, Nothing, Nothing)
            Assert.Equal(2, app.CommandBars("SelneVel").Controls.Count)
            addIn.OnDisconnection(ext_DisconnectMode.ext_dm_UserClosed, Nothing)
            Assert.Empty(app.CommandBars)
            Assert.Null(addIn.GetPowerPointApp())
        End Sub)
    End Sub

    <Fact> Sub DefineData()
        InAddInDomain(Sub()
            Start()
            Dim form = Definition("Object 2")
            ' "Object 2" has no stored link, so the form opens with an empty file field.
            Assert.Equal("Define data Demo", form.Text)
            Assert.Equal({"File:", "Sheet:", "Range:", "Close", "Refresh chart", "Save", ""},
                {form.lbDatei.Text, form.lbTabelle.Text, form.lbBereich.Text, form.cmdSchließen.Text, form.cmdAktualisieren.Text, form.cmdSave.Text, form.txtDatei.Text})
            form.cmdSchließen.PerformClick()
            Assert.Empty(Application.OpenForms.OfType(Of frmUpdate))
            form = Definition("Diagramm1")
            ' The stored link "path | Umsatz | A1:C3" appears split at the bars, with the spaces
            ' around each part gone.
            Assert.Equal({xls, "Umsatz", "A1:C3"}, {form.txtDatei.Text, form.txtTabelle.Text, form.txtBereich.Text})
            form.Close()
            For Each shape In {Nothing, "Rechteck 3"}
                ' No selection at all (the helper finds no shape named Nothing) and a selected
                ' shape not named as a chart give the same single message, and the form Definition
                ' returns must already be disposed by then.
                Assert.Equal({"InoOffP: No chart was selected."}, Answering(Sub() form = Definition(shape)))
                Assert.True(form.IsDisposed)
            Next
        End Sub)
    End Sub

    <Fact> Sub ChooseFile()
        InAddInDomain(Sub()
            Start()
            Dim form = Definition("Object 2")
            ' Answering types the path into the file dialog's name box and presses its open
            ' button; the chosen path must land in txtDatei.
            Answering(Sub() form.cmdDWahl.PerformClick(), file:=xls)
            Assert.Equal(xls, form.txtDatei.Text)
        End Sub)
    End Sub

    <Fact> Sub PickRange()
        InAddInDomain(Sub()
            Start()
            Dim form = Definition("Object 2")
            Dim width = form.Width
            ' The range box's position and the form's width, saved before picking starts so that
            ' the end of the test can check they are restored.
            Dim place = {form.txtBereich.Left, form.txtBereich.Top, width}
            form.txtDatei.Text = xls
            form.cmdExcel.PerformClick()
            ' The first click starts picking: the range box moves to the form's corner and the
            ' form shrinks by at least 50 pixels.
            Assert.Equal({0, 0}, {form.txtBereich.Left, form.txtBereich.Top})
            Assert.InRange(form.Width, 0, width - 50)
            ' The Excel the add-in started registered itself when it was created, so GetObject
            ' finds it.
            Dim excel As Excel.Application = GetObject(, "Excel.Application")
            Assert.True(excel.Visible)
            excel.ActiveWorkbook.Worksheets("Kosten").Range("A2:B4").Select()
            ' The clicks alternate between starting a pick and taking the selection back; this
            ' second one fills sheet and range and restores the width.
            form.cmdExcel.PerformClick()
            Assert.Equal({"Kosten", "A2:B4", width}, {form.txtTabelle.Text, form.txtBereich.Text, form.Width})
            ' The running Excel keeps the workbook and activates it again.
            excel.Workbooks.Open(xls)
            form.cmdExcel.PerformClick()
            Assert.Equal(2, excel.Workbooks.Count)
            Assert.Same(excel.Workbooks(0), excel.ActiveWorkbook)
            form.cmdExcel.PerformClick()
            ' A file the running Excel can't open: the form comes back whole, its fields kept.
            Dim kept = {form.txtTabelle.Text, form.txtBereich.Text, True, False}
            excel.ActiveWorkbook.Worksheets("Kosten").Range("B2").Select()
            form.txtDatei.Text = IO.Path.Combine(IO.Path.GetTempPath(), "fehlt.xls")
            Answering(Sub() form.cmdExcel.PerformClick())
            Assert.Equal(kept, {form.txtTabelle.Text, form.txtBereich.Text, form.ControlBox, form.TopMost})
            ' A file Excel can't open: the Excel started for it quits and the form comes back.
            excel.Quit()
            Dim said = Answering(Sub() form.cmdExcel.PerformClick())
            ' Splitting at the first ": " drops the message box's title, leaving only its text.
            Assert.StartsWith("1004 ", said.Single().Split({": "}, 2, StringSplitOptions.None)(1))
            Assert.Throws(Of Exception)(Function() GetObject(, "Excel.Application"))
            Assert.Equal(place, {form.txtBereich.Left, form.txtBereich.Top, form.Width})
        End Sub)
    End Sub

    <Fact> Sub SaveLink()
        InAddInDomain(Sub()
            Start()
            Dim form = Definition("Object 2")
            ' Another shape selected while the form is open: Save still links the form's chart.
            app.ActiveWindow.Selection.Shape = app.ActivePresentation.Slides(1).Shapes(1)
            form.txtDatei.Text = xls
            form.txtTabelle.Text = "Kosten"
            form.txtBereich.Text = "a2:b4"
            form.cmdSave.PerformClick()
            Dim cUpdate As New clsUpdate
            ' The stored counter is 1, so the newly linked chart is numbered 2 and renamed
            ' Diagramm2.
            Assert.Equal("Diagramm2", app.ActivePresentation.Slides(0).Shapes(0).Name)
            ' The range typed as "a2:b4" is stored in upper case.
            Assert.Equal(xls & " | Kosten | A2:B4", cUpdate.DiagrammVerweis("Diagramm2"))
            ' Saved again, the chart keeps its number and its link is replaced.
            form.txtBereich.Text = "a2:b3"
            form.cmdSave.PerformClick()
            ' The counter stays at 2 because no new number was taken on the second save.
            Assert.Equal({"Diagramm2", xls & " | Kosten | A2:B3", "2"},
                {app.ActivePresentation.Slides(0).Shapes(0).Name, cUpdate.DiagrammVerweis("Diagramm2"), CStr(cUpdate.DiagrammNrLesen())})
        End Sub)
    End Sub

    <Fact> Sub RefreshChart()
        InAddInDomain(Sub()
            Start()
            Dim form = Definition("Diagramm1")
            form.cmdAktualisieren.PerformClick()
            ' The block A1:C3 of Umsatz lands cell for cell at (1, 1) of the data sheet; A1 is
            ' empty, giving Nothing, and 11.5 prints with a point because Start set the culture to
            ' en-US.
            Assert.Equal({Nothing, "2025", "Nord", "12", "11.5"}, {Cell("Diagramm1", 1, 1), Cell("Diagramm1", 1, 2), Cell("Diagramm1", 2, 1), Cell("Diagramm1", 2, 2), Cell("Diagramm1", 3, 3)})
            form.txtTabelle.Text = "Fehlt"
            ' A missing sheet makes the refresh fail, and the message names slide 2, where
            ' Diagramm1 lies.
            Assert.Equal({"InoOffP: The data from " & xls & " out of  Fehlt used in slide 2 could not be refreshed."},
                Answering(Sub() form.cmdAktualisieren.PerformClick()))
        End Sub)
    End Sub

    <Fact> Sub About()
        InAddInDomain(Sub()
            Start()
            Definition("Object 2").cmdInfo.PerformClick()
            Dim info = Application.OpenForms.OfType(Of frmInfo).Single()
            Assert.Equal({"Info über SelneVel", "SelneVel", "Version 1.0.0.0", "Copyright © 2026", "SelneVel"},
                {info.Text, info.LabelProductName.Text, info.LabelVersion.Text, info.LabelCopyright.Text, info.LabelCompanyName.Text})
            Assert.EndsWith("their data." & vbCrLf & "Licienced for Demo", info.TextBoxDescription.Text)
            info.OKButton.PerformClick()
            Assert.Empty(Application.OpenForms.OfType(Of frmInfo))
        End Sub)
    End Sub

    <Fact> Sub RefreshAll()
        InAddInDomain(Sub()
            Start()
            ' Added first to slide 1, Diagramm3 comes before Diagramm1 in the refresh order, and
            ' its link points to the missing sheet Fehlt.
            app.ActivePresentation.Slides(0).Shapes.Add(New PowerPoint.Shape With {.Name = "Diagramm3"})
            Dim cUpdate As New clsUpdate
            cUpdate.DiagrammSchreiben("Diagramm3", xls & " | Fehlt | A1:B2", True)
            Dim said = Answering(Sub() Click("CallatorUpd2"), MsgBoxResult.Yes)
            ' The timer only ticks while a message box is up, so the progress window is caught at
            ' chart 1, whose failure shows a box; chart 2 refreshes without one and is never seen.
            ' The save question is answered Yes.
            Assert.Equal({"Refresh progress : Chart 1 of 2 is processed for refreshment.",
                 "InoOffP: The data from " & xls & " out of  Fehlt used in slide 1 could not be refreshed.",
                 "InoOffP: Refresh finished." & vbCrLf & "Do you want to save the changes?"}, said)
            Assert.Empty(Application.OpenForms.OfType(Of frmFortschritt))
            ' Reloading the file proves that the refreshed values were saved.
            app.ActivePresentation = New PowerPoint.Presentation(app.ActivePresentation.FullName)
            Assert.Equal("15", Cell("Diagramm1", 2, 3))
        End Sub)
    End Sub

    <Fact> Sub DemoLimit()
        InAddInDomain(Sub()
            Start()
            Dim cUpdate As New clsUpdate
            ' With the counter raised to 3, opening the form shows the demo message and locks the
            ' buttons for choosing, picking and saving, while refreshing still works.
            cUpdate.DiagrammNrSchreiben(3)
            Dim form As frmUpdate = Nothing
            Assert.Equal({"SelneVel: demo"}, Answering(Sub() form = Definition("Diagramm1")))
            Assert.Equal({False, False, False}, {form.cmdDWahl.Enabled, form.cmdExcel.Enabled, form.cmdSave.Enabled})
            form.cmdAktualisieren.PerformClick()
            Assert.Equal("Nord", Cell("Diagramm1", 2, 1))
        End Sub)
    End Sub

    <Fact> Sub StartFromHost()
        InAddInDomain(Sub()
            Start()
            Dim window As New PowerPointWindow(app, addIn)
            window.Show()
            ' Selecting the first list entry makes "Object 2" the selected shape, as the window's
            ' handler sets Selection.Shape.
            window.Controls.OfType(Of ListBox).Single().SelectedIndex = 0
            window.Controls.OfType(Of FlowLayoutPanel).Single().Controls.OfType(Of Button).First(Function(b) b.Text = "Definition").PerformClick()
            Assert.Equal("Object 2", Application.OpenForms.OfType(Of frmUpdate).Single().Label1.Text)
            window.Close()
            ' Closing the window calls OnBeginShutdown and OnDisconnection, which must remove the
            ' bar.
            Assert.Empty(app.CommandBars)
        End Sub)
    End Sub

    ''' <summary>Runs the test in an AppDomain of its own; a failure comes back with its text.</summary>
    Private Shared Sub InAddInDomain(test As CrossAppDomainDelegate)
        Dim domain = AppDomain.CreateDomain("SelneVel", Nothing, AppDomain.CurrentDomain.SetupInformation)
        domain.SetData("test", test)
        Try
            domain.DoCallBack(AddressOf RunTest)
        Finally
            ' Unloading in Finally drops the domain's shared fields and registrations even when
            ' the test fails.
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Sub RunTest()
        Try
            CType(AppDomain.CurrentDomain.GetData("test"), CrossAppDomainDelegate)()
        Catch ex As Exception
            ' Only the text, with its stack trace, goes back to the calling domain.
            Throw New Exception(ex.ToString())
        End Try
    End Sub

    ''' <summary>Starts the stand-in PowerPoint with a fresh presentation.</summary>
    Private Shared Sub Open(culture As String)
        ' The stub LanguageSettings reads this thread's UI culture, so it decides the add-in's
        ' language.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(culture)
        ' A new temporary file on every call, so that saving never changes another test's
        ' presentation.
        Dim file = IO.Path.GetTempFileName()
        Dim presentation = <presentation>
                               <property name="DiagrammNr" value="1"/>
                               <property name="Diagramm1" value=<%= xls & " | Umsatz | A1:C3" %>/>
                               <slide><shape name="Object 2"/></slide>
                               <slide><shape name="Diagramm1"/><shape name="Rechteck 3"/></slide>
                           </presentation>
        presentation.Save(file)
        ' The first Application registers under its ProgId and stays the one GetObject finds;
        ' later calls keep it and only replace the presentation.
        If app Is Nothing Then app = New PowerPoint.Application
        app.ActivePresentation = New PowerPoint.Presentation(file)
    End Sub

    ''' <summary>Opens the presentation and loads the add-in as the stand-in PowerPoint does.</summary>
    Private Shared Sub Start()
        Open("en-US")
        addIn = PowerPointHost.LoadAddIn(app)
    End Sub

    Private Shared Sub Click(tag As String)
        ' Execute raises the button's Click event, as a click in the window does.
        app.CommandBars("SelneVel").Controls.Find(Function(b) b.Tag = tag).Execute()
    End Sub

    ''' <summary>Selects the shape, clicks "Definition" and returns the form it opens.</summary>
    Private Shared Function Definition(shape As String) As frmUpdate
        ' A name that matches no shape, or Nothing, leaves nothing selected.
        app.ActiveWindow.Selection.Shape = app.ActivePresentation.Slides.SelectMany(Function(s) s.Shapes).FirstOrDefault(Function(s) s.Name = shape)
        Click("CallatorUpd1")
        ' The newest open frmUpdate, or Nothing when none is open.
        Return Application.OpenForms.OfType(Of frmUpdate).LastOrDefault()
    End Function

    Private Shared Function Cell(shape As String, row As Integer, column As Integer) As String
        Dim chart = app.ActivePresentation.Slides.SelectMany(Function(s) s.Shapes).Single(Function(s) s.Name = shape)
        ' Cells makes an empty entry for an unset cell, and CStr of its Nothing value stays
        ' Nothing.
        Return CStr(chart.OLEFormat.Object.Application.DataSheet.Cells(row, column).Value)
    End Function

    ''' <summary>
    ''' Runs the action, answering each message box with the reply and each file dialog with the file;
    ''' returns what each box said as "title: text", after the progress window as it stood then.
    ''' </summary>
    Private Shared Function Answering(action As Action, Optional reply As DialogResult = DialogResult.OK, Optional file As String = Nothing) As List(Of String)
        Dim said As New List(Of String)
        ' A Windows Forms timer ticks only while a message loop runs, i.e. while action shows a
        ' modal box or dialog, and it answers from there.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' A copy of the list, since answering a box closes it and
                                   ' changes OpenForms.
                                   For Each box In Application.OpenForms.Cast(Of Form).ToList()
                                       If TypeOf box Is frmFortschritt Then
                                           said.Add(box.Text & ": " & CType(box, frmFortschritt).lbFortschritt.Text)
                                       ElseIf box.GetType().Name = "MessageBoxForm" Then
                                           said.Add(box.Text & ": " & Field(box, box.GetType(), "msgbox_text"))
                                           ' Setting DialogResult closes the modal box with that
                                           ' reply, e.g. MsgBoxResult.Yes passed as
                                           ' DialogResult.Yes, both 6.
                                           box.DialogResult = reply
                                       ElseIf box.GetType().Name = "DialogForm" Then
                                           Dim dialog = Field(box, box.GetType(), "owner")
                                           ' The fields are declared on FileDialog, and a private
                                           ' field of a base class is found only through that base
                                           ' type.
                                           Field(dialog, GetType(FileDialog), "fileNameComboBox").Text = file
                                           Field(dialog, GetType(FileDialog), "openSaveButton").PerformClick()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        ' A box seen on several ticks is listed once, in the order it was first seen.
        Return said.Distinct().ToList()
    End Function

    Private Shared Function Field(owner As Object, type As Type, name As String) As Object
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner)
    End Function
End Class
