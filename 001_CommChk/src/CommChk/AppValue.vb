' Shared fields any code can read or set, holding an edition name, an update-check ID and a
' license key.
Namespace CommChk
Public Class AppValue
    Public Shared EditionName As String
    Public Shared UpdateCheckId As Guid
    Public Shared LicenseKey As String
End Class
End Namespace
