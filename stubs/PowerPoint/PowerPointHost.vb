' Stand-in for PowerPoint itself: opens a presentation in the stand-in's XML format, loads the
' add-in as PowerPoint does and shows the PowerPoint window.
Imports Extensibility
Imports Microsoft.Office.Interop

Public Module PowerPointHost
    ''' <summary>Starts with the presentation file named on the command line.</summary>
    <STAThread>
    Public Sub Main(args As String())
        ' Office loads a managed add-in into an AppDomain of its own. The stand-in PowerPoint runs
        ' there too, so that the add-in's calls and events stay within one domain.
        Dim domain = AppDomain.CreateDomain("SelneVel", Nothing, AppDomain.CurrentDomain.SetupInformation)
        domain.SetData("presentation", IO.Path.GetFullPath(args(0)))
        domain.DoCallBack(AddressOf Run)
    End Sub

    Private Sub Run()
        Dim app As New PowerPoint.Application With {.ActivePresentation = New PowerPoint.Presentation(AppDomain.CurrentDomain.GetData("presentation"))}
        Windows.Forms.Application.Run(New PowerPointWindow(app, LoadAddIn(app)))
    End Sub

    ''' <summary>Creates the add-in by its ProgId and connects it as PowerPoint does at startup.</summary>
    Public Function LoadAddIn(app As PowerPoint.Application) As IDTExtensibility2
        Dim addIn As IDTExtensibility2 = CreateObject("SelneVel.Connect")
        addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
        addIn.OnStartupComplete(Nothing)
        Return addIn
    End Function
End Module
