' Stores and reads per-user contact details and the install directory under HKEY_LOCAL_MACHINE
' through the managed Registry classes. The save method takes the four contact fields from a
' support manager, and the load method copies them into a support form's text boxes. Until a save
' has created the user-information subkey, the load leaves the form untouched. The module also
' holds a hive enumeration, native declarations for loading and unloading hives, and a wrapper
' that passes a removal request on to EzImage.
Imports Microsoft.Win32



Module Registrry


#Region "Enumeration"

    ''' <summary>
    ''' These members number the five hives from 0 upward; they are ordinals, not the native HKEY
    ''' handle values.
    ''' </summary>
    Public Enum HKey As Integer

        HKEY_CLASSES_ROOT = 0

        HKEY_CURRENT_USER = 1

        HKEY_LOCAL_MACHINE = 2

        HKEY_PERFORMANCE_DATA = 3

        HKEY_USERS = 4

    End Enum

#End Region

#Region "DECLARE STATEMENTS"

    ''' <summary>
    ''' Maps a hive file onto a subkey of the given root handle; the Integer result is a Win32 error
    ''' code, 0 on success.
    ''' </summary>
    Private Declare Function RegLoadKey Lib "advapi32" Alias _
        "RegLoadKey" (ByVal hKey As UInteger, ByVal _
        lpSubKey As String, ByVal lpFile As String) As Integer

    Private Declare Function RegUnLoadKey Lib "advapi32" Alias _
        "RegUnLoadKey" (ByVal hKey As UInteger, ByVal _
        lpSubKey As String) As Integer

#End Region

    ''' <summary>
    ''' Only delegates to EzImage, with no registry work of its own.
    ''' </summary>
    Public Sub Remove_NativeProgramFromTargetDrive()

        '//remove this from the native Driver
        EzImage.RemoveNativeProgramFromTargetDrive()

    End Sub

    Public Function GetInstalledPath() As String
        Dim installDirectory As RegistryKey
        installDirectory = Registry.LocalMachine
        Dim key As RegistryKey

        ' Opened for reading only: opening an HKLM key for writing needs administrator rights.
        ' An absent key gives an empty path.
        key = installDirectory.OpenSubKey("Software\SOLROTIA\EzBackup\", False)
        If key Is Nothing Then Return ""

        GetInstalledPath = CStr(key.GetValue("InstallDir"))
    End Function

    Public Sub SaveUserDataInTheRegistry(ByVal SupportManager As LogSupportManager)

        Dim userInfoKey As RegistryKey
        userInfoKey = Registry.LocalMachine

        Dim key As RegistryKey
        key = Registry.LocalMachine
        key = key.OpenSubKey("Software\SOLROTIA\DupliDisk-4\", True)

        Dim subKey As RegistryKey
        subKey = key.OpenSubKey("User.Information", False)

        ' The subkey is created through the writable parent key, so the writable open by full path
        ' below can find it.
        If subKey Is Nothing Then
            key.CreateSubKey("User.Information")
        End If

        userInfoKey = userInfoKey.OpenSubKey("Software\SOLROTIA\DupliDisk-4\\User.Information", True)

        ' Passing a String to SetValue stores a string value and overwrites any earlier value with
        ' the same name.
        userInfoKey.SetValue("First.Name", SupportManager.UserInformation.FirstName)
        userInfoKey.SetValue("Last.Name", SupportManager.UserInformation.LastName)
        userInfoKey.SetValue("Email.Address", SupportManager.UserInformation.EmailAddress)
        userInfoKey.SetValue("Phone.Number", SupportManager.UserInformation.PhoneNumber)

        'close the registry keys
        key.Close()
        userInfoKey.Close()

    End Sub

    Public Sub GetUserData(ByVal SupportForm As LogSupportForm)

        Dim userInfoKey As RegistryKey
        userInfoKey = Registry.LocalMachine

        Dim key As RegistryKey
        key = Registry.LocalMachine
        Dim subKey As RegistryKey
        subKey = key.OpenSubKey("Software\SOLROTIA\DupliDisk-4\\User.Information", False)

        ' When no save has happened yet, the form fields keep whatever text they already had.
        If subKey Is Nothing Then
            Exit Sub
        Else
            userInfoKey = key.OpenSubKey("Software\SOLROTIA\DupliDisk-4\\User.Information", False)
            ' GetValue returns Nothing for any of these names that was never written.
            SupportForm.txtFirstName.Text = CStr(userInfoKey.GetValue("First.Name"))
            SupportForm.txtLastName.Text = CStr(userInfoKey.GetValue("Last.Name"))
            SupportForm.txtEmailAddress.Text = CStr(userInfoKey.GetValue("Email.Address"))
            SupportForm.txtPhoneNumber.Text = CStr(userInfoKey.GetValue("Phone.Number"))
        End If
        'close the registry keys
        key.Close()
        userInfoKey.Close()

    End Sub

End Module
