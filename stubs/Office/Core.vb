' Stand-in for Office's shared library (Microsoft.Office.Core): command bars, the UI language and
' document properties, with only the members that SelneVel and the stand-in PowerPoint use.
Namespace Microsoft.Office.Core
    Public Enum MsoAppLanguageID
        msoLanguageIDUI = 2
    End Enum

    Public Enum MsoControlType
        msoControlButton = 1
    End Enum

    Public Enum MsoButtonStyle
        msoButtonCaption = 2
    End Enum

    Public Enum MsoBarPosition
        msoBarTop = 1
    End Enum

    Public Enum MsoDocProperties
        msoPropertyTypeNumber = 1
        msoPropertyTypeString = 4
    End Enum

    Public Class LanguageSettings
        ''' <summary>The UI language is the current UI culture's, so LANG=de_DE.UTF-8 gives 1031.</summary>
        Public Function LanguageID(Id As MsoAppLanguageID) As Integer
            Return Globalization.CultureInfo.CurrentUICulture.LCID
        End Function
    End Class

    Public Class CommandBars
        Inherits List(Of CommandBar)

        Default Public Overloads ReadOnly Property Item(Index As String) As CommandBar
            Get
                Return Find(Function(bar) bar.Name = Index)
            End Get
        End Property

        Public Overloads Function Add(Name As String) As CommandBar
            Dim bar As New CommandBar With {.Name = Name, .Parent = Me}
            MyBase.Add(bar)
            Return bar
        End Function
    End Class

    Public Class CommandBar
        Public Property Name As String
        Public Property Visible As Boolean
        Public Property Position As MsoBarPosition
        Public ReadOnly Property Controls As New CommandBarControls
        Friend Parent As CommandBars

        Public Sub Delete()
            Parent.Remove(Me)
        End Sub
    End Class

    Public Class CommandBarControls
        Inherits List(Of CommandBarButton)

        ''' <summary>Finds a control by its caption, as Office does; Nothing when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(Index As String) As CommandBarButton
            Get
                Return Find(Function(control) control.Caption = Index)
            End Get
        End Property

        Public Overloads Function Add(Type As MsoControlType) As CommandBarButton
            Dim button As New CommandBarButton With {.Parent = Me}
            MyBase.Add(button)
            Return button
        End Function
    End Class

    Public Class CommandBarButton
        Public Property Caption As String
        Public Property Style As MsoButtonStyle
        Public Property Tag As String
        Public Property OnAction As String
        Public Property Visible As Boolean
        Friend Parent As CommandBarControls

        Public Event Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

        ''' <summary>Clicks the button, as the stand-in PowerPoint window does.</summary>
        Public Sub Execute()
            RaiseEvent Click(Me, False)
        End Sub

        Public Sub Delete()
            Parent.Remove(Me)
        End Sub
    End Class

    Public Class DocumentProperty
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class DocumentProperties
        Inherits List(Of DocumentProperty)

        ''' <summary>Raises an error for a name that isn't there, as Office does.</summary>
        Default Public Overloads ReadOnly Property Item(Index As String) As DocumentProperty
            Get
                Return Me.First(Function(p) p.Name = Index)
            End Get
        End Property

        Public Overloads Function Add(Name As String, LinkToContent As Boolean, Type As MsoDocProperties, Value As Object) As DocumentProperty
            Dim p As New DocumentProperty With {.Name = Name, .Value = Value}
            MyBase.Add(p)
            Return p
        End Function
    End Class
End Namespace
