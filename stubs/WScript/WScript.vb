' Stand-in for the Windows Script Host shell object that CreateObject("WScript.Shell") makes. RegRead
' reads a value by its full registry path, as WSH takes it ("HKEY_LOCAL_MACHINE\...\Name", or the
' short roots HKLM, HKCU, HKCR; a path ending in "\" reads the key's default value), and fails as the
' real one does when the value is missing. Outside Windows the registry holds none of the values that
' Windows keeps about itself; the one the program asks for, the language Windows was installed in
' (Nls\Language\InstallLanguage, a hex language id such as "0409"), is answered from the running
' system's installed culture.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace IWshRuntimeLibrary

    <ProgId("WScript.Shell")>
    <ComVisible(True)>
    Public Class WshShell

        Private Const InstallLanguageKey As String = "HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Nls\Language"

        Public Function RegRead(Name As String) As Object
            Dim cut As Integer = Name.LastIndexOf("\"c)
            If cut < 0 Then Throw Unreadable(Name)
            Dim keyPath As String = ExpandRoot(Name.Substring(0, cut))
            Dim valueName As String = Name.Substring(cut + 1)
            Dim value As Object = Nothing
            Try
                value = Registry.GetValue(keyPath, valueName, Nothing)
            Catch ex As ArgumentException
                Throw New COMException($"Invalid root in registry key ""{Name}"".", &H80070002)
            End Try
            If value Is Nothing AndAlso Environment.OSVersion.Platform <> PlatformID.Win32NT AndAlso
                    String.Equals(keyPath, InstallLanguageKey, StringComparison.OrdinalIgnoreCase) AndAlso
                    (valueName.Equals("InstallLanguage", StringComparison.OrdinalIgnoreCase) OrElse valueName.Equals("Default", StringComparison.OrdinalIgnoreCase)) Then
                value = CultureInfo.InstalledUICulture.LCID.ToString("X4")
            End If
            If value Is Nothing Then Throw Unreadable(Name)
            Return value
        End Function

        Private Shared Function ExpandRoot(keyPath As String) As String
            Dim root As String = keyPath.Split("\"c)(0)
            Dim full As String
            Select Case root.ToUpperInvariant()
                Case "HKLM" : full = "HKEY_LOCAL_MACHINE"
                Case "HKCU" : full = "HKEY_CURRENT_USER"
                Case "HKCR" : full = "HKEY_CLASSES_ROOT"
                Case Else : Return keyPath
            End Select
            Return full & keyPath.Substring(root.Length)
        End Function

        Private Shared Function Unreadable(name As String) As Exception
            Return New COMException($"Unable to open registry key ""{name}"" for reading.", &H80070002)
        End Function

    End Class

End Namespace
