Imports System
Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Namespace CommChk
Public Class FormDlgAbout
    Inherits System.Windows.Forms.Form

    ' SHGetFileInfo declarations.  
    <DllImport("shell32.dll", EntryPoint:="SHGetFileInfo")> _
    Private Shared Function apiSHGetFileInfo( _
        ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, _
        ByRef psfi As SHFILEINFO, _
        ByVal cbFileInfo As Integer, _
        ByVal uFlags As Integer) _
        As IntPtr
    End Function
    ' Releases an icon handle that SHGetFileInfo returned.
    <DllImport("user32.dll", EntryPoint:="DestroyIcon")> _
    Private Shared Function apiDestroyIcon(ByVal hIcon As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Managed mirror of the shell structure that SHGetFileInfo fills. The two strings are
    ''' marshalled inline as fixed buffers of 260 and 80 characters, so their order and sizes set
    ''' the byte count passed as cbFileInfo.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        ' : icon
        Public iIcon As IntPtr
        ' : icoIndex
        Public dwAttributes As Integer
        ' SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' SHGFI_LARGEICON is zero, so passing SHGFI_ICON alone already yields the large icon.
    ''' </summary>
    Const SHGFI_ICON As Integer = &H100
    Const SHGFI_LARGEICON As Integer = &H0

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FormDlgAbout_Load( _
                    ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.Load
        pictureAppIcon.Image = getAppIconImage()

        ' Get Assembly Information
        Dim assem As System.Reflection.Assembly = Assembly.GetExecutingAssembly
        Dim attrProduct As System.Reflection.AssemblyProductAttribute
        Dim attrCompany As System.Reflection.AssemblyCompanyAttribute
        Dim attrCopyright As System.Reflection.AssemblyCopyrightAttribute

        ' Each lookup returns Nothing when the assembly lacks that attribute, so the assembly must
        ' carry all three for the label assignments below to succeed.
        attrProduct = CType(System.Attribute.GetCustomAttribute(assem, _
                    GetType(System.Reflection.AssemblyProductAttribute)), _
                    System.Reflection.AssemblyProductAttribute)
        attrCompany = CType(System.Attribute.GetCustomAttribute(assem, _
                    GetType(System.Reflection.AssemblyCompanyAttribute)), _
                    System.Reflection.AssemblyCompanyAttribute)
        attrCopyright = CType(System.Attribute.GetCustomAttribute(assem, _
                    GetType(System.Reflection.AssemblyCopyrightAttribute)), _
                    System.Reflection.AssemblyCopyrightAttribute)

        labelProduct.Text = attrProduct.Product
        labelEdition.Text = AppValue.EditionName

        Dim ver As System.Version = assem.GetName.Version
        labelVersion.Text = ver.Major.ToString & "." & _
                            ver.Minor.ToString & " ( " & _
                            ver.ToString & " )"

        labelCompany.Text = attrCompany.Company
        labelCopyright.Text = attrCopyright.Copyright

        labelInfo1.Text = "You can buy source codes of this software."
        labelInfo2.Text = "Please see web site for further details."
    End Sub

    Private Sub linkWebsite_LinkClicked( _
                    ByVal sender As Object, _
                    ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                    Handles linkWebsite.LinkClicked
        Try
            ' A failure to start the browser is swallowed, so the click never raises an error.
            System.Diagnostics.Process.Start("http://www.vendor.example/en/")
        Catch
        End Try

    End Sub

    ' Get Application Icon from System
    Private Function getAppIconImage() As Image
        Dim img As Image
        Dim assem As System.Reflection.Assembly = Assembly.GetExecutingAssembly()
        Dim shfi As New SHFILEINFO()
        ' Passes the executable's full path; a zero return means the shell gave no icon and
        ' shfi.hIcon is not used.
        Dim ret As IntPtr = apiSHGetFileInfo( _
                                assem.Location, 0, shfi, _
                                Marshal.SizeOf(shfi), SHGFI_ICON)
        If Not (ret).Equals(IntPtr.Zero) Then
            ' The bitmap is a copy, so the icon and the shell's handle are released at once.
            Dim appIcon As Icon = System.Drawing.Icon.FromHandle(shfi.hIcon)
            img = appIcon.ToBitmap
            appIcon.Dispose()
            apiDestroyIcon(shfi.hIcon)
        Else
            ' Fallback when the shell lookup fails, so the picture box always gets an image.
            img = _
                System.Drawing.SystemIcons.Application.ToBitmap
        End If

        Return img
    End Function

End Class
End Namespace
