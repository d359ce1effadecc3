Option Explicit On
Option Strict On

Imports System.Windows.Forms

Public Class frmAboutBox

    Private Sub frmAboutBox_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Icon = DisplayIcon
        ' The form sees Escape first, whichever control has the focus.
        Me.KeyPreview = True

        Me.Text = String.Format("About {0}", DisplayName)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = DisplayName
        Me.LabelVersion.Text = DisplayVersion
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.TextBoxBy.Text = "J Example"
    End Sub

    ''' <summary>
    ''' btnOK also carries DialogResult.Cancel, so a ShowDialog caller gets Cancel whether the
    ''' dialog closes by OK or by Escape.
    ''' </summary>
    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub AboutBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
