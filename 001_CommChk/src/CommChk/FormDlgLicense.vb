' Runs a modal license dialog that receives the expected key through its constructor. On load it
' fills a read-only description of the trial restrictions. As the user types, the Enter key is
' switched between the register and try buttons. Register compares the entry with the stored key
' and sets the Yes result only on a match. Try opens the web site, holds a wait cursor for two
' seconds and shows a reminder without closing the dialog.
Imports System
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace CommChk
Public Class FormDlgLicense
    Inherits System.Windows.Forms.Form

    Public Sub New(ByVal licenseKey As String)
        MyBase.New()
        InitializeComponent()
        _licenseKey = licenseKey
    End Sub

    ''' <summary>
    ''' Holds the expected key; the constructor overwrites this initial empty value after
    ''' InitializeComponent.
    ''' </summary>
    Private _licenseKey As String = ""

    Private Sub FormDlgLicense_Load( _
                    ByVal sender As System.Object, ByVal e As System.EventArgs) _
                    Handles MyBase.Load
        ' Lines are joined with vbCrLf, because a multiline TextBox breaks lines only on CR+LF.
        Dim s As String

        s = ""
        s += "You can try this software for free. "
        s += "Please buy the license key if you use this software continuously. "
        s += vbCrLf + vbCrLf
        s += "Restrictions of software are removed by entering the license key. "
        s += vbCrLf + vbCrLf
        s += " * A process to display the dialog for entering the license key at startup is removed. "
        s += vbCrLf
        s += " * A process to display the web site of Telsano at startup is removed. "
        s += vbCrLf + vbCrLf
        s += "Please see the web site for further details. "
        s += vbCrLf

        textInfo.Text = s
    End Sub

    Private Sub textLicenseKey_TextChanged( _
                    ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles textLicenseKey.TextChanged
        ' Whitespace-only input counts as empty, so "  " keeps Enter on buttonTry until a
        ' non-blank character is typed.
        If 0 < textLicenseKey.Text.Trim.Length Then
            AcceptButton = buttonRegister
        Else
            AcceptButton = buttonTry
        End If
    End Sub

    Private Sub buttonRegister_Click( _
                    ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles buttonRegister.Click
        ' The comparison is exact, so it is case-sensitive and does not trim the input. On a
        ' match, the Yes result closes the dialog; it is set here, not on the button, since Mono
        ' closes the dialog as soon as a button's result is set, before this handler runs. On a
        ' mismatch no result is set, so the dialog stays open.
        If textLicenseKey.Text = _licenseKey Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Else
            Dim s As String

            s = "Entered license key is not right.    "

            MessageBox.Show( _
                        s, _
                        "Confirmation", _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Information)

            ' Clearing the text raises TextChanged, which moves AcceptButton back to buttonTry.
            textLicenseKey.Clear()
            textLicenseKey.Focus()
        End If
    End Sub

    Private Sub buttonTry_Click( _
                    ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles buttonTry.Click
        Dim s As String

        ' The wait cursor covers the browser launch and the pause, and is reset before the message
        ' box appears.
        Cursor.Current = Cursors.WaitCursor

        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/en/")
        Catch
        End Try

        ' Blocks the UI thread for 2000 ms, during which the form does not repaint or respond.
        Threading.Thread.Sleep(2000)

        Cursor.Current = Cursors.Default

        s = "Please buy the license key if you use this software continuously.    "

        MessageBox.Show( _
                    s, _
                    "Confirmation", _
                    MessageBoxButtons.OK, _
                    MessageBoxIcon.Information)

    End Sub

    Private Sub buttonExit_Click( _
                    ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles buttonExit.Click
    End Sub

End Class
End Namespace
