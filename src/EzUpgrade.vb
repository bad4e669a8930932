' Stores a product license code in the local machine registry and reports each activation to a
' remote upgrade web service. It also offers lookups for license eligibility and the upgrade
' address. RegisterLicense drives the flow: it searches every version subkey for the code and
' reads the current version name. It then picks SetActivationDate or SetNewActivationDate
' depending on what earlier code exists, and writes the code under the current version subkey.
Imports Microsoft.Win32

Module EzUpgrade

    ''' <summary>
    ''' Shared by all three public methods, and each one replaces it with a fresh proxy before use,
    ''' so settings such as the timeout do not carry from one call to the next.
    ''' </summary>
    Private _EzUpgrade As WebServices.EzUpgrade.EzUpgrade
    Private Const LICENSE_CODE As String = "LicenseCode"

    ''' <summary>
    ''' Updates a license code and an activation date to be change according to license scheme.
    ''' </summary>
    ''' <param name="licenseCode">The license code can be either charge or discounted</param>
    ''' <param name="licenseScheme">The license scheme to be updated</param>
    ''' <param name="schemeCustomerID">The customer ID of certain license scheme</param>
    Public Sub RegisterLicense(ByVal licenseCode As String, ByVal licenseScheme As WebServices.EzUpgrade.LicenseScheme, ByVal schemeCustomerID As Integer)

        Try
            _EzUpgrade = New WebServices.EzUpgrade.EzUpgrade
            ' Timeout is in milliseconds, so each web call here gives up after two seconds and
            ' ends in the Catch below; IsLicenseEligible and GetUpgradeURL build proxies without
            ' this setting.
            _EzUpgrade.Timeout = 2000

            ' A code already stored under any version subkey is left alone, so calling again with
            ' the same code makes no web call and writes nothing.
            If IsLicenseRegistered(licenseCode) Then
                ''Nothing to do
            Else
                Debug_WriteLine("--> License code not found in the registry.")
                Dim regSoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\DPS\EzBackup\", True)
                ' The CurrentVersion value names the subkey the code belongs to. For example, with
                ' subkey 1.0 holding code A, CurrentVersion 2.0 and a new code B: no 2.0 subkey
                ' exists and A is the last code found, so SetNewActivationDate(A, B) runs and 2.0
                ' is created holding B.
                Dim subkeyversion As String = GetCurrentVersionInRegistry()
                If regSoftware.OpenSubKey(subkeyversion) Is Nothing Then
                    Debug_WriteLine("--> Registering license code: " & licenseCode)
                    ' get the last used license code
                    Dim lastlicense As String = GetLastLicenseRegistered()
                    ' if last license is empty, the customer may have just Installed a new release.
                    ' Registry version must have been changed
                    If lastlicense = "" Then
                        ' No code exists anywhere under the product key, so this is sent as a
                        ' first activation rather than a move from an earlier code.
                        _EzUpgrade.SetActivationDate(licenseCode, WebServices.EzUpgrade.Products.EzBackup, licenseScheme, schemeCustomerID)
                    Else
                        _EzUpgrade.SetNewActivationDate(lastlicense, licenseCode, licenseScheme, schemeCustomerID)
                    End If
                    Debug_WriteLine("--> Creating subkey for version: " & subkeyversion)
                    ' The registry write comes after the web call, so if the call throws, nothing
                    ' is stored and a later RegisterLicense with the same code tries again.
                    Dim regRoot As RegistryKey = regSoftware.CreateSubKey(subkeyversion)
                    regRoot.SetValue(LICENSE_CODE, licenseCode, RegistryValueKind.ExpandString)
                Else
                    Dim regRoot As RegistryKey = regSoftware.OpenSubKey(subkeyversion, True)
                    Debug_WriteLine("--> Registering license code: " & licenseCode & vbCrLf & _
                            "--> Using old license code: " & regRoot.GetValue(LICENSE_CODE).ToString)
                    ' The subkey must hold a different code here, because IsLicenseRegistered
                    ' found none equal to licenseCode; the service moves the activation from that
                    ' old code before it is overwritten.
                    _EzUpgrade.SetNewActivationDate(regRoot.GetValue(LICENSE_CODE).ToString, licenseCode, licenseScheme, schemeCustomerID)
                    Debug_WriteLine("--> Replacing license code in existing subkey: " & subkeyversion)
                    regRoot.SetValue(LICENSE_CODE, licenseCode, RegistryValueKind.ExpandString)
                End If
            End If

        Catch ex As Exception
            ' Every failure, from the web service or the registry, ends here; the caller gets no
            ' result or exception, only the debug output and the log show it.
            Debug_WriteLine("--> Error in RegisterLicense(): " & ex.ToString)
            WriteToLog("Error registering license code: " & ex.Message)
        End Try

    End Sub

    Public Function IsLicenseEligible(ByVal licenseCode As String) As Boolean
        _EzUpgrade = New WebServices.EzUpgrade.EzUpgrade
        Return _EzUpgrade.IsLicenseEligible(licenseCode)
    End Function

    Public Function GetUpgradeURL(ByVal licenseCode As String) As String
        _EzUpgrade = New WebServices.EzUpgrade.EzUpgrade
        Return _EzUpgrade.GetUpgradeURL(WebServices.EzUpgrade.Products.EzBackup, licenseCode)
    End Function

    Private Function GetCurrentVersionInRegistry() As String
        ' If the CurrentVersion value is absent, GetValue returns Nothing and ToString throws,
        ' which RegisterLicense catches.
        Dim regSoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\DPS\EzBackup\")
        Return regSoftware.GetValue("CurrentVersion").ToString
    End Function

    Private Function IsLicenseRegistered(ByVal licenseCode As String) As Boolean
        Dim regSoftware As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\DPS\EzBackup\")
        For Each skey As String In regSoftware.GetSubKeyNames
            Dim regVersion As RegistryKey = regSoftware.OpenSubKey(skey)
            If Not regVersion Is Nothing Then
                ' Exact, case-sensitive match; a subkey without the value reads as an empty
                ' string, so an empty licenseCode matches it.
                If regVersion.GetValue(LICENSE_CODE, "").ToString = licenseCode Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gets the last registered license in the machine. This is used in upgrading process
    ''' </summary>
    ''' <returns>If a newer version is not registered in reg, method returns empty string</returns>
    Private Function GetLastLicenseRegistered() As String
        Dim lastLicense As String = ""
        Dim regSoftware As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\DPS\EzBackup\")
        Dim regVersion As Microsoft.Win32.RegistryKey
        Dim Versions As String() = regSoftware.GetSubKeyNames()
        If Not Versions.Length = 0 Then
            For i As Integer = 0 To Versions.Length - 1
                regVersion = regSoftware.OpenSubKey(Versions(i))
                If Not regVersion Is Nothing Then
                    ' Later subkeys overwrite earlier ones, so the result is the non-empty code of
                    ' the last subkey in the order GetSubKeyNames returns them.
                    If Not regVersion.GetValue(LICENSE_CODE, "").ToString.Equals("") Then
                        lastLicense = regVersion.GetValue(LICENSE_CODE, "").ToString
                    End If
                End If
            Next
            Return lastLicense
        Else
            Return ""
        End If
    End Function

End Module
