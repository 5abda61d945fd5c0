' Fills an info dialog from the assembly's metadata when it loads, adding description and license
' text; the OK button closes it.
Imports System
Imports System.Reflection
Imports System.Windows.Forms
Public NotInheritable Class frmInfo

    Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Titel des Formulars wird aus den Titelinformationen der Assembly festgelegt.
        Dim ApplicationTitle As String
        ' An empty assembly title falls back to the assembly name, so the caption is still set.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ' Only the last extension is stripped, so a name like "A.B.dll" becomes "A.B".
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("Info über {0}", ApplicationTitle)

        ' Die verschiedenen Text der Informationen werden aus den AssemblyAttribute-Werten festgelegt.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        ' The description gets a line break, then SprachText(20) and Lizenz joined directly with
        ' no separator.
        Me.TextBoxDescription.Text = My.Application.Info.Description & vbCrLf & SprachText(20) & Lizenz
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
