' Stand-in for PowerPoint's interop assembly, with only the members that SelneVel and the stand-in
' PowerPoint program use. A presentation is a plain XML file of the stand-in's own: its custom
' document properties, and its slides with their shapes by name and each chart's data sheet.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint
    <ProgId("PowerPoint.Application")>
    Public Class Application
        Public ReadOnly Property CommandBars As New CommandBars
        Public ReadOnly Property LanguageSettings As New LanguageSettings
        Public ReadOnly Property ActiveWindow As New DocumentWindow
        Public Property ActivePresentation As Presentation

        Public Sub New()
            Register("PowerPoint.Application", Me)
        End Sub
    End Class

    Public Class DocumentWindow
        Public ReadOnly Property Selection As New Selection
    End Class

    Public Class Selection
        ''' <summary>The shape selected in the stand-in PowerPoint window, or Nothing.</summary>
        Public Property Shape As Shape

        Public ReadOnly Property ShapeRange As ShapeRange
            Get
                If Shape Is Nothing Then Throw New COMException("Nothing appropriate is currently selected.")
                Return New ShapeRange With {.Shape = Shape}
            End Get
        End Property
    End Class

    Public Class ShapeRange
        Friend Shape As Shape

        ''' <summary>
        ''' Holds a single shape and takes only the index 1, while PowerPoint's ShapeRange can hold
        ''' several shapes and also takes a shape's name as index.
        ''' </summary>
        Default Public ReadOnly Property Item(Index As Integer) As Shape
            Get
                If Index <> 1 Then Throw New ArgumentOutOfRangeException(NameOf(Index))
                Return Shape
            End Get
        End Property
    End Class

    Public Class Presentation
        Public ReadOnly Property FullName As String
        ''' <summary>
        ''' Slides here, and Shapes below, are zero-based lists, unlike PowerPoint's collections,
        ''' which count from 1.
        ''' </summary>
        Public ReadOnly Property Slides As New List(Of Slide)
        Public ReadOnly Property CustomDocumentProperties As New DocumentProperties

        ''' <summary>Opens the presentation file.</summary>
        Public Sub New(FileName As String)
            FullName = IO.Path.GetFullPath(FileName)
            Dim file = XDocument.Load(FullName)
            ' Every property is read back as a string, so DiagrammNr comes back as text after a
            ' reload, while PowerPoint keeps each property's type.
            For Each p In file.Root.<property>
                CustomDocumentProperties.Add(p.@name, False, MsoDocProperties.msoPropertyTypeString, p.@value)
            Next
            For Each s In file.Root.<slide>
                Dim slide As New Slide With {.SlideIndex = Slides.Count + 1}
                For Each sh In s.<shape>
                    Dim shape As New Shape With {.Name = sh.@name}
                    For Each c In sh.<cell>
                        shape.OLEFormat.Object.Application.DataSheet.Cells(CInt(c.@row), CInt(c.@column)).Value = c.Value
                    Next
                    slide.Shapes.Add(shape)
                Next
                Slides.Add(slide)
            Next
        End Sub

        Public Sub Save()
            Dim file = <presentation>
                           <%= From p In CustomDocumentProperties Select <property name=<%= p.Name %> value=<%= p.Value %>/> %>
                           <%= From slide In Slides Select
                               <slide>
                                   <%= From shape In slide.Shapes Select
                                       <shape name=<%= shape.Name %>>
                                           <%= From c In shape.OLEFormat.Object.Application.DataSheet.Values Where c.Value.Value IsNot Nothing
                                               Select <cell row=<%= c.Key.Item1 %> column=<%= c.Key.Item2 %>><%= c.Value.Value %></cell> %>
                                       </shape> %>
                               </slide> %>
                       </presentation>
            file.Save(FullName)
        End Sub
    End Class

    Public Class Slide
        Public Property SlideIndex As Integer
        Public ReadOnly Property Shapes As New List(Of Shape)
    End Class

    Public Class Shape
        Public Property Name As String
        Public ReadOnly Property OLEFormat As New OLEFormat
    End Class

    ''' <summary>Every shape of the stand-in holds an MS Graph chart.</summary>
    Public Class OLEFormat
        Public ReadOnly Property [Object] As New Graph.Chart
    End Class
End Namespace

' Stand-in for MS Graph, the chart object inside a PowerPoint shape: its data sheet only.
Namespace Microsoft.Office.Interop.Graph
    Public Class Chart
        Public ReadOnly Property Application As New Application
    End Class

    Public Class Application
        Public ReadOnly Property DataSheet As New DataSheet
    End Class

    Public Class DataSheet
        Friend ReadOnly Values As New SortedDictionary(Of Tuple(Of Integer, Integer), Range)

        Public Function Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Dim key = Tuple.Create(RowIndex, ColumnIndex)
            If Not Values.ContainsKey(key) Then Values(key) = New Range
            Return Values(key)
        End Function
    End Class

    Public Class Range
        Public Property Value As Object
    End Class
End Namespace
