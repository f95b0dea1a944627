' STAND-IN for the vendor's licence service, which checks a registration name and serial and
' cannot be had here. It always refuses, so the builder runs unregistered with its limits.
Namespace Global.LicenceService
    Public Class LicenceServer
        ''' <summary>Asks the licence service about a name and serial. Always refuses.</summary>
        Public Shared Function CheckSerial(ByVal sName As String, ByVal sSerial As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
