' Stand-in for the maker's string cipher cStringCodierenEnkodieren (library Engine, which the
' program imports project-wide: mdlErKoLicense.vb calls it unqualified, without an Imports line).
' The cipher hides the expiry date of the result-converter licence file. It is the maker's secret
' and is not reconstructed: Decrypt yields no text, so no date, and ErKoLicenseValid fails as it
' does without a licence.
Namespace Engine

    Public NotInheritable Class cStringCodierenEnkodieren

        Private Sub New()
        End Sub

        ''' <summary>Always String.Empty: no decoder here.</summary>
        Public Shared Function Decrypt(cipherText As String, key As Integer) As String
            Return String.Empty
        End Function

    End Class

End Namespace
