''' <summary>
''' The licence key. Its callers only create it; no key is ever made.
''' </summary>
Friend Class clsLicenseKey
End Class
