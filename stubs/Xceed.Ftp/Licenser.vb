' Stand-in for Xceed.Ftp.Licenser: a plain property that the program sets. No key is checked.
Public NotInheritable Class Licenser
    Public Shared Property LicenseKey As String
End Class
