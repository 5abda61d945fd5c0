Imports Microsoft.Office.Core

''' <summary>
''' The links ("file | sheet | range") and the chart counter are custom document properties of the
''' active presentation, so they are saved with it.
''' </summary>
Public Class clsUpdate
    Private ppApp As PowerPoint.Application = GetObject(, "powerpoint.application")
    Private Const DiagrammNrName As String = "DiagrammNr"

    Public Function DiagrammVerweis(ByVal ShapeName As String) As String
        Return ppApp.ActivePresentation.CustomDocumentProperties(ShapeName).Value
    End Function

    Public Function DiagrammNrLesen() As Integer
        ' Bis zum ersten Speichern hat die Präsentation keinen Zähler.
        Try
            Return ppApp.ActivePresentation.CustomDocumentProperties(DiagrammNrName).Value
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Sub DiagrammNrSchreiben(ByVal Nr As Integer)
        With ppApp.ActivePresentation.CustomDocumentProperties
            Try
                .Item(DiagrammNrName).Value = Nr
            Catch ex As Exception
                .Add(Name:=DiagrammNrName, LinkToContent:=False, Type:=MsoDocProperties.msoPropertyTypeNumber, Value:=Nr)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Neu adds the link of a newly numbered chart; otherwise the stored link is replaced.
    ''' </summary>
    Public Sub DiagrammSchreiben(ByVal ShapeName As String, ByVal Verweis As String, ByVal Neu As Boolean)
        With ppApp.ActivePresentation.CustomDocumentProperties
            If Neu = True Then
                .Add(Name:=ShapeName, LinkToContent:=False, Type:=MsoDocProperties.msoPropertyTypeString, Value:=Verweis)
            Else
                .Item(ShapeName).Value = Verweis
            End If
        End With
    End Sub

    ''' <summary>
    ''' Puts the values of the range into the data sheet of the named chart, starting at its first
    ''' cell; a range that can't be read is reported with the chart's slide number.
    ''' </summary>
    Public Sub DatenAktualisieren(ByVal Datei As String, ByVal Tabelle As String, ByVal Bereich As String, ByVal ShapeName As String)
        Dim sld As PowerPoint.Slide
        Dim shp As PowerPoint.Shape
        For Each sld In ppApp.ActivePresentation.Slides
            For Each shp In sld.Shapes
                If shp.Name = ShapeName Then
                    Try
                        DatenEinlesen(Datei, Tabelle, Bereich, shp.OLEFormat.Object.Application.DataSheet)
                    Catch ex As Exception
                        MsgBox(SprachText(11) & Datei & SprachText(12) & Tabelle & SprachText(13) & sld.SlideIndex & SprachText(14), , SprachText(10))
                    End Try
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Private Sub DatenEinlesen(ByVal Datei As String, ByVal Tabelle As String, ByVal Bereich As String, ByVal Datenblatt As Object)
        ' Eine eigene Excel-Instanz, damit die des Anwenders unberührt bleibt.
        Dim exApp As Excel.Application = CreateObject("Excel.Application")
        Try
            Dim Werte As Object = exApp.Workbooks.Open(Datei).Worksheets(Tabelle).Range(Bereich).Value
            For i As Integer = 1 To UBound(Werte, 1)
                For j As Integer = 1 To UBound(Werte, 2)
                    Datenblatt.Cells(i, j).Value = Werte(i, j)
                Next
            Next
        Finally
            exApp.Quit()
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes every linked chart ("Diagr...") from its stored link with the progress window,
    ''' then asks whether to save the presentation.
    ''' </summary>
    Public Sub DiagrammeAktualisieren()
        Dim Diagramme As New List(Of String)
        Dim sld As PowerPoint.Slide
        Dim shp As PowerPoint.Shape
        For Each sld In ppApp.ActivePresentation.Slides
            For Each shp In sld.Shapes
                If Microsoft.VisualBasic.Left(shp.Name, 5) = "Diagr" Then Diagramme.Add(shp.Name)
            Next
        Next

        Dim Fortschritt As New frmFortschritt
        Fortschritt.Text = SprachText(15)
        Fortschritt.pbFortschritt.Maximum = Diagramme.Count
        Fortschritt.Show()
        For i As Integer = 1 To Diagramme.Count
            Fortschritt.lbFortschritt.Text = SprachText(16) & i & SprachText(17) & Diagramme.Count & SprachText(18)
            Fortschritt.pbFortschritt.Value = i
            Fortschritt.Refresh()
            Dim Werte() As String = Split(DiagrammVerweis(Diagramme(i - 1)), "|")
            DatenAktualisieren(Trim(Werte(0)), Trim(Werte(1)), Trim(Werte(2)), Diagramme(i - 1))
        Next
        Fortschritt.Close()

        If MsgBox(SprachText(9), MsgBoxStyle.YesNo, SprachText(10)) = MsgBoxResult.Yes Then
            ppApp.ActivePresentation.Save()
        End If
    End Sub
End Class
