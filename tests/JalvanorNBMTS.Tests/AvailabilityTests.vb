' Checks that CWord.IsWordAvailable and CExcel.IsExcelAvailable both report False with no
' registered version or version 8, and True with version 16. Each case passes its version into the
' new domain and the combined result back out through domain data, then restores the variable and
' removes the temporary registry.
Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' IsWordAvailable/IsExcelAvailable read HKEY_CLASSES_ROOT\Word.Application\CurVer (and Excel's).
''' Mono keeps the registry in files under MONO_REGISTRY_PATH: each check runs in a new application
''' domain with a registry of its own, empty or holding the keys an install writes.
''' </summary>
Public Class AvailabilityTests

    <Fact>
    Public Sub WordAndExcelAreAvailableOnlyWhenRegisteredFromVersion9On()
        Assert.Equal("False False", CheckWithRegisteredVersion(Nothing))
        Assert.Equal("False False", CheckWithRegisteredVersion("8"))
        Assert.Equal("True True", CheckWithRegisteredVersion("16"))
    End Sub

    Private Shared Function CheckWithRegisteredVersion(ByVal Version As String) As String
        ' A new GUID per call keeps cases from seeing each other's keys.
        Dim strRegistry As String = Path.Combine(Path.GetTempPath(), "nbm-registry-" & Guid.NewGuid().ToString("N"))
        Dim strOldRegistry As String = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", strRegistry)
        Dim Domain As AppDomain = AppDomain.CreateDomain("registry", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Domain.SetData("Version", Version)
            Domain.DoCallBack(AddressOf CheckInThisDomain)
            Return CStr(Domain.GetData("Result"))
        Finally
            AppDomain.Unload(Domain)
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", strOldRegistry)
            ' The directory may not exist when no keys were written.
            If Directory.Exists(strRegistry) Then Directory.Delete(strRegistry, True)
        End Try
    End Function

    Private Shared Sub CheckInThisDomain()
        Dim Version As String = CStr(AppDomain.CurrentDomain.GetData("Version"))
        ' With Nothing no keys are written, so both checks find no CurVer.
        If Version IsNot Nothing Then
            For Each strProgram As String In {"Word", "Excel"}
                Using Key As RegistryKey = Registry.ClassesRoot.CreateSubKey(strProgram & ".Application\CurVer")
                    ' String.Empty sets the key's default value, e.g. "Word.Application.16".
                    Key.SetValue(String.Empty, strProgram & ".Application." & Version)
                End Using
            Next
        End If
        ' Booleans join as text, e.g. "True True".
        AppDomain.CurrentDomain.SetData("Result", CWord.IsWordAvailable() & " " & CExcel.IsExcelAvailable())
    End Sub

End Class
