' Shows the product's about box and switches its title and key-code button between full and
' evaluation wording based on the shared AppUnlocked flag. The key-code button opens frmKeyCode
' modally, and the flag is checked again once that dialog closes.
Namespace Evolution
Public Class frmAbout

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Tries three browser executables in turn with the same address, moving to the next only when
    ''' starting the previous one throws; a failure of the last one is not caught.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Process.Start("IExplore.exe", "www.ralvorio.co.uk/about.htm")
        Catch
            Try
                Process.Start("mozilla.exe", "www.ralvorio.co.uk/about.htm")
            Catch ex As Exception
                Process.Start("netscape.exe", "www.ralvorio.co.uk/about.htm")
            End Try
        End Try
    End Sub

    Private Sub bKeyCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bKeyCode.Click

        Dim k As New frmKeyCode
        k.ShowDialog()

        ' ShowDialog blocks until frmKeyCode closes, so this reads whatever AppUnlocked that form
        ' set during registration.
        If AppUnlocked = True Then
            Label1.Text = "Evolution Access Converter 1.2 Full Version"
            bKeyCode.Visible = False
            Me.Close()
        End If
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = Label1.Text & " 1.2"
        Label4.Text = "Evolution is designed to convert Forms and Code modules, created in Access 2000 to VB.NET Source Files"
        Label6.Text = "We welcome all comments and suggestions on improvements we could make to this product"

        ' Both branches replace Label1 completely, so the version text appended above does not
        ' survive.
        If AppUnlocked = True Then
            Label1.Text = "Evolution Access Converter 1.2 Full Version"
            bKeyCode.Visible = False
        Else
            Label1.Text = "Evolution Access Converter 1.2 Evaluation Version"
            bKeyCode.Visible = True
        End If
    End Sub
End Class
End Namespace
