Imports System.Globalization

''' <summary>
''' What the main window tells about this computer.
''' </summary>
Public Class Info

    Public Function GetOSName() As String
        Return My.Computer.Info.OSFullName
    End Function

    Public Function GetOSArchitecture() As String
        Return If(Environment.Is64BitOperatingSystem, "64-Bit", "32-Bit")
    End Function

    ' True when the user interface language is German.
    Public Function IsGermany() As Boolean
        Return CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "de"
    End Function

End Class
