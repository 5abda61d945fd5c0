Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

''' <summary>
''' PowerPoint loads this class by its ProgId and GUID; the OnAction strings below repeat the
''' ProgId.
''' </summary>
<GuidAttribute("F7E7BD0C-9680-47BA-A046-DB1D522F55E0"), ProgIdAttribute("SelneVel.Connect")> _
Public Class Connect

Implements Extensibility.IDTExtensibility2

Private applicationObject As Object
Private addInInstance As Object

''' <summary>
''' These are kept as fields so the Click handlers stay attached as long as the add-in holds the
''' references.
''' </summary>
Private WithEvents MyButton1 As Microsoft.Office.Core.CommandBarButton
Private WithEvents MyButton2 As Microsoft.Office.Core.CommandBarButton

Sub OnBeginShutdown(ByRef custom As Array) Implements _
        IDTExtensibility2.OnBeginShutdown
    ' Errors are ignored so the bar is still deleted when a button is already gone.
    On Error Resume Next
    MyButton1.Delete()
    MyButton1 = Nothing
    MyButton2.Delete()
    MyButton2 = Nothing
    ' 1. Es kann sein, dass der Commandbar, der in
    ' OnStartupComplete erstellt wurde, nun wieder gelöscht
    ' werden soll. Startet der Anwender keine neue PowerPoint-
    ' Session, stehen dem Add-In die bestehenden Commandbars
    ' weiterhin zur Verfügung. Aus diesem Grund löschen wir
    ' sie beim Anwender wieder.
    ' Der eindeutige Name des Commandbars wird bei OnStartupComplete
    ' festgelegt.
    applicationObject.commandbars("SelneVel").delete
End Sub

Sub OnAddInsUpdate(ByRef custom As Array) Implements _
        IDTExtensibility2.OnAddInsUpdate
    ' 2. Ein Add-In kann auch nachträglich freigeschaltet werden.
    ' In diesem Fall gibt es keine neue PowerPoint-Session und
    ' auch kein Ereignis OnStartupComplete. AddInsUpdate wird augerufen.
End Sub

Sub OnStartupComplete(ByRef custom As Array) Implements _
        IDTExtensibility2.OnStartupComplete
    ' Errors are ignored so one failed step does not stop startup. The language is set first
    ' because the captions come from SprachText.
    On Error Resume Next
    ' Ermitteln der Language ID der Benutzeroberfläche
    ' von PowerPoint. Die Ermittlung
    ' der Language ID muss zur Container-Anwendung
    ' erfolgen.
    SetSpracheID(CShort(applicationObject.LanguageSettings.LanguageID(MsoAppLanguageID.msoLanguageIDUI)))


    Dim oBars As Microsoft.Office.Core.CommandBars, oBar As Microsoft.Office.Core.CommandBar

    ' Neuen Commandbar hinzufügen
    oBars = applicationObject.CommandBars
    ' This name is also used to delete the bar in OnBeginShutdown, so keep both equal.
    oBar = oBars.Add("SelneVel")

    ' Button erzeugen (falls der Button nach Löschung des Commandbars
    ' noch vorhanden ist, wird er nicht neu erzeugt
    MyButton1 = oBar.Controls("CallatorUpd1")
    ' The lookup string and the Tag set below are the same literal, so change them together.
    If MyButton1 Is Nothing Then
        MyButton1 = oBar.Controls.Add(MsoControlType.msoControlButton)
        With MyButton1
            .Caption = SprachText(0)
            .Style = MsoButtonStyle.msoButtonCaption
            .Tag = "CallatorUpd1"
            ' The bracketed ProgId sends the click to this add-in and must match
            ' ProgIdAttribute.
            .OnAction = "!<SelneVel.Connect>"
            .Visible = True
        End With
    End If

    ' Button erzeugen (falls der Button nach Löschung des Commandbars
    ' noch vorhanden ist, wird er nicht neu erzeugt
    MyButton2 = oBar.Controls("CallatorUpd2")
    If MyButton2 Is Nothing Then
        MyButton2 = oBar.Controls.Add(MsoControlType.msoControlButton)
        With MyButton2
            .Caption = SprachText(1)
            .Style = MsoButtonStyle.msoButtonCaption
            .Tag = "CallatorUpd2"
            .OnAction = "!<SelneVel.Connect>"
            .Visible = True
        End With
    End If
    oBar.Visible = True
    oBar.Position = MsoBarPosition.msoBarTop

    oBar = Nothing

    ' Cleanup
    oBars = Nothing
End Sub

Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements _
        IDTExtensibility2.OnDisconnection
    On Error Resume Next
    ' 3. Add-In wieder freigeben.
    ' Es kann aber auch sein, dass PowerPoint im Information-
    ' Hiding-Mode offen ist und dass der Anwender das Add-In
    ' auf Disabled setzt. Hier beenden wir unsere Aktivitäten.
    If RemoveMode <> ext_DisconnectMode.ext_dm_HostShutdown Then
        ' On host shutdown PowerPoint has already called OnBeginShutdown, so cleanup runs here
        ' only when the add-in is unloaded some other way.
        OnBeginShutdown(custom)
    End If
    ' Referenz auf Container-Anwendung löschen
    applicationObject = Nothing
End Sub

Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements _
        IDTExtensibility2.OnConnection
    applicationObject = application
    addInInstance = addInInst
    ' A later load raises no OnStartupComplete, so Case Else builds the toolbar itself.
    Select Case connectMode
        Case ext_ConnectMode.ext_cm_Startup
            ' 1. Okay, beim Laden durch PowerPoint ist
            ' alles ok. Wir warten auf OnStartupComplete.
        Case Else
            ' 2. Fein, das Add-In wurde von einem Anwender
            ' geladen, weil es zuvor aktualisiert oder manuell
            ' durch den Anwender auf Active gestellt wurde.
            OnStartupComplete(custom)
    End Select
End Sub

Private Sub MyButton1_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, _
        ByRef CancelDefault As Boolean) Handles MyButton1.Click
    ' The form is shown modeless, so each click opens another instance.
    Dim Update As New frmUpdate
    Update.Show()
End Sub

Private Sub MyButton2_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, _
        ByRef CancelDefault As Boolean) Handles MyButton2.Click
    Dim cUpdate As New clsUpdate
    cUpdate.DiagrammeAktualisieren()
End Sub

''' <summary>
''' This returns Nothing after OnDisconnection.
''' </summary>
Public Function GetPowerPointApp() As Object
    ' Referenz auf Container-Anwendung liefern.
    Return applicationObject
End Function
End Class
