''' <summary>
''' Dialog that links a selected PowerPoint shape to an Excel workbook, sheet and cell range, and
''' stores that link through clsUpdate. On load it reads the current PowerPoint selection. A shape
''' whose name starts with "Diagr" has its stored link parsed into the three text boxes; one
''' starting with "Objec" counts as not yet linked; anything else closes the form. The Excel button
''' shrinks the form to the range box and opens the workbook so a range can be picked, and a second
''' click reads that selection back and restores the layout. Save writes the link string, first
''' naming a new shape from an incremented counter.
''' </summary>
Public Class frmUpdate
    ''' <summary>
    ''' Bound once, when the form is created, to the PowerPoint instance already running; NamePrüfen
    ''' reads its active selection.
    ''' </summary>
    Private ppApp As PowerPoint.Application = GetObject(, "powerpoint.application")
    Private cUpdate As New clsUpdate
    Private shp As PowerPoint.Shape
    Private shpName As String
    Private DiagrammNr As Integer
    ''' <summary>
    ''' True while the selected shape has no stored link yet; cmdSave uses it to choose between
    ''' creating a new numbered name and overwriting the existing entry.
    ''' </summary>
    Private DiagrammNeu As Boolean
    ''' <summary>
    ''' Saved layout for the compact Excel mode: first index 0 holds horizontal values (width, left)
    ''' and 1 vertical ones (height, top); second index 0 is the form, 1 is txtBereich and 2 is
    ''' cmdExcel.
    ''' </summary>
    Private PosC(1, 3) As Integer
    ''' <summary>
    ''' True while the form is in the compact range-picking layout; decides which branch
    ''' cmdExcel_Click takes.
    ''' </summary>
    Private Zustand As Boolean

    Private Sub cmdSchließen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSchließen.Click
        Me.Close()
    End Sub
    Private Sub cmdAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAktualisieren.Click
        ' Uses the text boxes as they stand, so unsaved edits are used too; shpName comes from
        ' NamePrüfen or cmdSave.
        cUpdate.DatenAktualisieren(txtDatei.Text, txtTabelle.Text, txtBereich.Text, shpName)
    End Sub

    Private Sub cmdDWahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDWahl.Click
        With odDatei
            .Filter = "Excel(*.xls)|*.xls"
            .Multiselect = False
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtDatei.Text = .FileName
            End If
        End With
    End Sub

    Private Sub frmUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The demo check runs before the selection is read, so the limit applies whether the shape
        ' is new or already linked.
        If Demo = True Then DemoPrüfen()
        NamePrüfen()
        SpracheSetzen()
    End Sub
    Private Sub NamePrüfen()
        Try
            shp = ppApp.ActiveWindow.Selection.ShapeRange.Item(1)
            shpName = shp.Name
        Catch ex As Exception
        End Try
        Label1.Text = shpName
        ' If reading the selection failed, shpName stays Nothing, Left returns an empty string and
        ' the Else branch shows the message. Names starting with "Diagr" match those cmdSave
        ' creates.
        If Microsoft.VisualBasic.Left(shpName, 5) = "Diagr" Then
            DiagrammNeu = False
            WerteEinlesen(shpName)
        ElseIf Microsoft.VisualBasic.Left(shpName, 5) = "Objec" Then
            DiagrammNeu = True
        Else
            MsgBox(SprachText(19), , SprachText(10))
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Splits the stored link at its two "|" characters and trims the spaces cmdSave writes around
    ''' them. For "x.xls | S | A1", iTrenn1 is 7 and Left gives "x.xls "; iTrenn2 is 11 and Mid from
    ''' 8 for 3 gives " S "; Mid from 12 gives " A1". Trimmed, these become x.xls, S and A1.
    ''' </summary>
    Private Sub WerteEinlesen(ByVal ShapeName As String)
        Dim iTrenn1 As Integer
        Dim iTrenn2 As Integer
        Dim Werte As String = cUpdate.DiagrammVerweis(ShapeName)

        iTrenn1 = InStr(Werte, "|")
        txtDatei.Text = Trim(Microsoft.VisualBasic.Left(Werte, iTrenn1 - 1))

        iTrenn2 = InStr(iTrenn1 + 1, Werte, "|")
        txtTabelle.Text = Trim(Microsoft.VisualBasic.Mid(Werte, iTrenn1 + 1, iTrenn2 - iTrenn1 - 1))

        txtBereich.Text = Trim(Microsoft.VisualBasic.Mid(Werte, iTrenn2 + 1))
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If DiagrammNeu = True Then
            ' Increments the stored counter before reading it back, so a counter of 4 yields
            ' "Diagramm5", whose "Diagr" prefix NamePrüfen recognises.
            cUpdate.DiagrammNrSchreiben(cUpdate.DiagrammNrLesen() + 1)
            shpName = "Diagramm" & cUpdate.DiagrammNrLesen()
            Label1.Text = shpName
            ' The form's own shape, even if the selection has changed since; renamed before
            ' writing so the stored link key matches the name NamePrüfen reads later.
            shp.Name = shpName
            ' Stored as file | sheet | range with the range uppercased, the format WerteEinlesen
            ' splits.
            cUpdate.DiagrammSchreiben(shpName, txtDatei.Text & " | " & txtTabelle.Text & " | " & UCase(txtBereich.Text), True)
            ' Later saves from this form then overwrite the same entry instead of numbering a new
            ' chart.
            DiagrammNeu = False
        Else
            cUpdate.DiagrammSchreiben(shpName, txtDatei.Text & " | " & txtTabelle.Text & " | " & UCase(txtBereich.Text), False)
        End If
    End Sub

    Private Sub cmdExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExcel.Click
        If Zustand = False Then
            ' Remembers the full layout so the Else branch can put every control back.
            PosC(0, 1) = txtBereich.Left
            PosC(1, 1) = txtBereich.Top
            PosC(0, 2) = cmdExcel.Left
            PosC(1, 2) = cmdExcel.Top
            PosC(0, 0) = Me.Width
            PosC(1, 0) = Me.Height
            txtBereich.Left = 0
            txtBereich.Top = 0
            cmdExcel.Top = 0
            cmdExcel.Left = txtBereich.Width + 20
            ' The form shrinks to just the range box and this button, with 20-pixel gaps.
            Me.Width = txtBereich.Width + 20 + cmdExcel.Width + 20
            Me.Height = cmdExcel.Height + 40
            ' Set before ExcelVerweis, which on a failed open clicks this button again to restore
            ' the layout through the Else branch; the form then stays as restored.
            Zustand = True
            Call ExcelVerweis()
            ' Still True only if ExcelVerweis did not restore the layout; the compact form then
            ' stays above Excel and has no close box until the button is clicked again.
            If Zustand = True Then
                Me.TopMost = True
                Me.ControlBox = False
            End If
        Else
            txtBereich.Left = PosC(0, 1)
            txtBereich.Top = PosC(1, 1)
            Zustand = False
            ' Guarded so the layout is restored even when Excel no longer answers or has no usable
            ' selection.
            Try
                Call Excelreturn()
            Catch ex As Exception
            End Try
            Me.TopMost = False
            cmdExcel.Left = PosC(0, 2)
            cmdExcel.Top = PosC(1, 2)
            Me.Width = PosC(0, 0)
            Me.Height = PosC(1, 0)
            Me.ControlBox = True
        End If
    End Sub
    Private exApp As Excel.Application
    Private Sub ExcelVerweis()
        Dim instanz As Boolean = False
        Dim neuinst As Boolean = False

        Try
            ' Reuses a running Excel if there is one; neuinst records that a new instance was
            ' started, so only that instance is quit after a failed open.
            exApp = GetObject(, "Excel.Application")
        Catch ex As Exception
            exApp = CreateObject("Excel.Application")
            neuinst = True
        End Try
        exApp.Visible = True

        Dim wb As Excel.Workbook

        For Each wb In exApp.Workbooks
            ' Matching is by exact full path, so an already open copy is activated instead of
            ' being opened a second time.
            If wb.FullName = txtDatei.Text Then
                wb.Activate()
                instanz = True
                Exit For
            End If
        Next
        If instanz = False Then
            Try
                exApp.Workbooks.Open(txtDatei.Text)
            Catch ex As Exception
                ' Error 1004 restores the normal layout through cmdExcel; other errors only show a
                ' message and leave the compact layout.
                If Err.Number = 1004 Then
                    MsgBox(Err.Number & " " & ex.Message & "__" & neuinst)
                    Zustand = True
                    If neuinst = True Then
                        exApp.Quit()
                    End If
                    exApp = Nothing
                    cmdExcel.PerformClick()
                Else
                    MsgBox(Err.Number & " " & ex.Message)
                End If
                Exit Sub
            End Try
        End If
    End Sub
    Private Sub Excelreturn()
        Dim Bereich As Excel.Range
        Bereich = exApp.ActiveWindow.RangeSelection
        txtTabelle.Text = Bereich.Worksheet.Name
        ' Drops the absolute markers, so "$A$1:$B$5" becomes "A1:B5".
        txtBereich.Text = Replace(Bereich.AddressLocal(), "$", "")
        ' Releases the reference; the next compact session obtains Excel again through
        ' ExcelVerweis.
        exApp = Nothing
    End Sub
    ''' <summary>
    ''' The captions come out empty unless SetSpracheID has filled the texts beforehand.
    ''' </summary>
    Private Sub SpracheSetzen()
        If Demo = True Then
            Me.Text = SprachText(2) & " Demo"
        Else
            Me.Text = SprachText(2)
        End If
        lbDatei.Text = SprachText(3)
        lbTabelle.Text = SprachText(4)
        lbBereich.Text = SprachText(5)
        cmdSchließen.Text = SprachText(6)
        cmdAktualisieren.Text = SprachText(7)
        cmdSave.Text = SprachText(8)
    End Sub

    Private Sub cmdInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInfo.Click
        Dim Info As New frmInfo
        Info.Show()
    End Sub
    Private Sub DemoPrüfen()
        ' Once the stored chart counter exceeds 2, the editing controls are disabled, leaving
        ' refresh, close and info usable.
        If cUpdate.DiagrammNrLesen > 2 Then
            MsgBox("demo")
            cmdDWahl.Enabled = False
            cmdExcel.Enabled = False
            cmdSave.Enabled = False
        End If

    End Sub


End Class
