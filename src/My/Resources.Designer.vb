' Strongly typed access to the texts and pictures of My\Resources.resx, laid out as Visual Studio's
' resource class generator lays it out. The resx is compiled into the manifest resource
' "DD4.Resources"; a name added to the resx needs its property here.

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DD4.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AdobeReaderRequired() As String
            Get
                Return ResourceManager.GetString("AdobeReaderRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property arrow_64x42() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_64x42", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_64x42_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("arrow_64x42_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property computer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("computer", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ConfirmCancel() As String
            Get
                Return ResourceManager.GetString("ConfirmCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property copy_disk64x53() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_disk64x53", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy_disk64x53_OK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_disk64x53_OK", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy_disk64x53_X() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("copy_disk64x53_X", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DD4_EzCopy() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DD4_EzCopy", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DD4_EzRaid() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DD4_EzRaid", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DD4_Microraid() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DD4_Microraid", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DD4_SATA_Flexmount() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DD4_SATA_Flexmount", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DiskDrive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DiskDrive", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DiskPartNotInstalled() As String
            Get
                Return ResourceManager.GetString("DiskPartNotInstalled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EzRaid_BayMount_5_25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EzRaid_BayMount_5_25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EzSolution_Front1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EzSolution_Front1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EzSolution_Opened() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EzSolution_Opened", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Flashing_green() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Flashing_green", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Flashing_red() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Flashing_red", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Flashing_yellow() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Flashing_yellow", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property globe() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("globe", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GreenLed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GreenLed", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property InitialRebootRequired() As String
            Get
                Return ResourceManager.GetString("InitialRebootRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseActivated() As String
            Get
                Return ResourceManager.GetString("LicenseActivated", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseCannotReachSever() As String
            Get
                Return ResourceManager.GetString("LicenseCannotReachSever", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseCouldNotVerify() As String
            Get
                Return ResourceManager.GetString("LicenseCouldNotVerify", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseErrorOccurred() As String
            Get
                Return ResourceManager.GetString("LicenseErrorOccurred", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseReachedLimit() As String
            Get
                Return ResourceManager.GetString("LicenseReachedLimit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseRegistrationFailed() As String
            Get
                Return ResourceManager.GetString("LicenseRegistrationFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseRegistrationSucceeded() As String
            Get
                Return ResourceManager.GetString("LicenseRegistrationSucceeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseWrongProduct() As String
            Get
                Return ResourceManager.GetString("LicenseWrongProduct", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ManagePartitionsBox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ManagePartitionsBox", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MigrationFailed() As String
            Get
                Return ResourceManager.GetString("MigrationFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MigrationSucceeded() As String
            Get
                Return ResourceManager.GetString("MigrationSucceeded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property moving_arrow_left() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moving_arrow_left", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property moving_arrow_right() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("moving_arrow_right", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PanelBox() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PanelBox", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ProceedToManagePartitions() As String
            Get
                Return ResourceManager.GetString("ProceedToManagePartitions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RebootRequired() As String
            Get
                Return ResourceManager.GetString("RebootRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RedLed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RedLed", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RegistrationNotRequired() As String
            Get
                Return ResourceManager.GetString("RegistrationNotRequired", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SwapDrive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SwapDrive", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SystemDrive() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SystemDrive", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UnusualError() As String
            Get
                Return ResourceManager.GetString("UnusualError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerifyConvertVolume() As String
            Get
                Return ResourceManager.GetString("VerifyConvertVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerifyDataMigration() As String
            Get
                Return ResourceManager.GetString("VerifyDataMigration", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerifyExpandVolume() As String
            Get
                Return ResourceManager.GetString("VerifyExpandVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerifyMoveAndExpandVolume() As String
            Get
                Return ResourceManager.GetString("VerifyMoveAndExpandVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerifyMoveVolume() As String
            Get
                Return ResourceManager.GetString("VerifyMoveVolume", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeConvertFailed() As String
            Get
                Return ResourceManager.GetString("VolumeConvertFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeConvertSuccess() As String
            Get
                Return ResourceManager.GetString("VolumeConvertSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeExpansionFailed() As String
            Get
                Return ResourceManager.GetString("VolumeExpansionFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeExpansionSuccess() As String
            Get
                Return ResourceManager.GetString("VolumeExpansionSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeMoveAndExpandSuccess() As String
            Get
                Return ResourceManager.GetString("VolumeMoveAndExpandSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeMoveInvalidPartition() As String
            Get
                Return ResourceManager.GetString("VolumeMoveInvalidPartition", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeMoveSuccess() As String
            Get
                Return ResourceManager.GetString("VolumeMoveSuccess", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VolumeMoveUnknownError() As String
            Get
                Return ResourceManager.GetString("VolumeMoveUnknownError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property YellowLed() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("YellowLed", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
