' STAND-IN for Chilkat's .NET Zip component (ChilkatDotNet), which cannot be had from the
' package registry here. It holds only the members the builder calls. UnlockComponent is a
' licence check and always refuses.
Namespace Global.Chilkat
    Public Class Zip
        Implements IDisposable

        ''' <summary>The licence unlock. This stand-in never unlocks: it always returns False.</summary>
        Public Function UnlockComponent(ByVal sUnlockCode As String) As Boolean
            Return False
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
