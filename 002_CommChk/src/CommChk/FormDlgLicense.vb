Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Threading

Namespace CommChk

''' --------------------------------------------------------------------
'''  <summary>
'''  Form for entry of license information
'''  </summary>
''' --------------------------------------------------------------------
Public Class FormDlgLicense
    Inherits System.Windows.Forms.Form

    ''' --------------------------------------------------------------------
    ''' <summary>Data for license key</summary>
    ''' --------------------------------------------------------------------
    Dim _licenseKey As String = ""


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Form initializer
    ''' </summary>
    ''' <param name="licenseKey">String of license key</param>
    ''' --------------------------------------------------------------------
    Public Sub New(ByVal licenseKey As String)
        '
        ' Required for Windows Form Designer support
        '
        Me.InitializeComponent()

        ' Kept as the only value buttonRegister_Click accepts.
        _licenseKey = licenseKey
    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Form load event handler
    ''' </summary>
    ''' <param name="sender">Event source</param>
    ''' <param name="e">Event argument</param>
    ''' --------------------------------------------------------------------
    Private Sub FormDlgLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim info As String = ""

        info += "You can try this software for free. "
        info += "Please buy the license key if you use this software continuously. "
        info += vbCrLf + vbCrLf
        info += "Restrictions of software are removed by entering the license key. "
        info += vbCrLf + vbCrLf
        info += " * A process to display the dialog for entering the license key at startup is removed. "
        info += vbCrLf
        info += " * A process to display the web site of Telsano at startup is removed. "
        info += vbCrLf + vbCrLf
        info += "Please see the web site for further details. "
        info += vbCrLf

        Me.textInfo.Text = info
    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Event handler when any characters are input in license key
    ''' </summary>
    ''' <param name="sender">Event source</param>
    ''' <param name="e">Event argument</param>
    ''' --------------------------------------------------------------------
    Private Sub textLicenseKey_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles textLicenseKey.TextChanged
        ' Enter goes to Register only once non-blank text is present; empty or whitespace-only
        ' input sends Enter to Try.
        If 0 < Me.textLicenseKey.Text.Trim().Length Then
            Me.AcceptButton = Me.buttonRegister
        Else
            Me.AcceptButton = Me.buttonTry
        End If
    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Event handler for button 'Register'
    ''' </summary>
    ''' <param name="sender">event source</param>
    ''' <param name="e">event argument</param>
    ''' --------------------------------------------------------------------
    Private Sub buttonRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonRegister.Click
        ' The entry is compared as typed, with no trimming, so surrounding spaces make the key
        ' fail even though they don't count when choosing the Enter-key button.
        If Me.textLicenseKey.Text <> _licenseKey Then
            Dim msg As String

            msg = "Entered license key is not right.    "

            MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' buttonRegister carries DialogResult.Yes, so without resetting to None a wrong key
            ' would still close the dialog as registered.
            Me.DialogResult = DialogResult.None

            ' Clearing the field also switches the Enter-key button back to Try through
            ' TextChanged.
            Me.textLicenseKey.Clear()
            Me.textLicenseKey.Focus()
        End If
    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Event handler for button 'Try'
    ''' </summary>
    ''' <param name="sender">event source</param>
    ''' <param name="e">event argument</param>
    ''' --------------------------------------------------------------------
    Private Sub buttonTry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonTry.Click
        Cursor.Current = Cursors.WaitCursor

        ' A failure to open the browser is ignored so the reminder still shows and the dialog
        ' still closes with No.
        Try
            Process.Start("http://www.vendor-site.example/en/")
        Catch
        End Try

        ' This pause blocks the UI thread for 2000 ms, keeping the wait cursor shown and holding
        ' back the message box until it ends.
        Thread.Sleep(2000)

        Cursor.Current = Cursors.Default

        Dim msg As String

        msg = "Please buy the license key if you use this software continuously.    "

        ' After this returns, buttonTry's DialogResult.No closes the dialog.
        MessageBox.Show(msg, "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Event handler for button 'Exit'
    ''' </summary>
    ''' <param name="sender">event source</param>
    ''' <param name="e">event argument</param>
    ''' --------------------------------------------------------------------
    Private Sub buttonExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonExit.Click
    End Sub

End Class

End Namespace
