''' <summary>
''' Shared colours, fonts, images and texts. Every property is read-only and computed on each
''' access, so nothing here holds state.
''' </summary>
Public Class AppResources

    ''' <summary>
    ''' Colours are returned as Color structures, so a caller changing its copy never affects anyone
    ''' else. The custom ones are fixed RGB values, e.g. FontText is the dark gray 51,51,51.
    ''' </summary>
    Public Class Colors

        ''' <summary>
        ''' Color.Black is a named known colour, so it compares unequal with Color.FromArgb(0, 0, 0)
        ''' under = or Equals even though both draw the same pixels. Compare ToArgb() values when
        ''' matching colours that come from different sources.
        ''' </summary>
        Public Shared ReadOnly Property Black() As Color
            Get
                Return Color.Black
            End Get
        End Property

        Public Shared ReadOnly Property Blue() As Color
            Get
                ' FromArgb with three arguments sets alpha to 255, so this colour is fully opaque.
                ' It is not the framework's named Color.Blue (0,0,255); in hex it is #003164.
                Return Color.FromArgb(0, 49, 100)
            End Get
        End Property

        Public Shared ReadOnly Property BrightGreen() As Color
            Get
                ' This uses the same opaque three-argument form as Blue. 31,204,37 is #1FCC25, the
                ' lighter of the two greens here.
                Return Color.FromArgb(31, 204, 37)
            End Get
        End Property

        Public Shared ReadOnly Property DarkGreen() As Color
            Get
                ' Every channel of 19,128,29 (#13801D) is lower than in BrightGreen, so this is
                ' the darker of the two greens.
                Return Color.FromArgb(19, 128, 29)
            End Get
        End Property

        Public Shared ReadOnly Property FontText() As Color
            Get
                ' Equal red, green and blue values give a neutral gray. #333333 is lighter than
                ' the Black property (0,0,0), so text in this colour reads softer than pure black.
                Return Color.FromArgb(51, 51, 51)
            End Get
        End Property

        Public Shared ReadOnly Property LightGray() As Color
            Get
                ' Despite the property name, this returns WhiteSmoke (245,245,245), not the
                ' framework's Color.LightGray (211,211,211). Switching to the latter would visibly
                ' darken everything that uses this property.
                Return Color.WhiteSmoke
            End Get
        End Property

        Public Shared ReadOnly Property PartitionHighlight() As Color
            Get
                ' Gainsboro is 220,220,220, one step darker than LightGray's 245 per channel. A
                ' highlighted area therefore stays distinguishable when it sits on a LightGray
                ' background.
                Return Color.Gainsboro
            End Get
        End Property

        ''' <summary>
        ''' Windows Forms accepts a transparent BackColor only on controls that support it;
        ''' assigning it to others throws.
        ''' </summary>
        Public Shared ReadOnly Property Transparent() As Color
            Get
                ' Color.Transparent has alpha 0 (ARGB 0,255,255,255), so filling with it draws
                ' nothing. Controls that accept it show their parent's background instead.
                Return Color.Transparent
            End Get
        End Property

        Public Shared ReadOnly Property White() As Color
            Get
                ' This is a named known colour with every channel at 255. The same Equals caveat
                ' as Black applies when comparing it with FromArgb(255, 255, 255).
                Return Color.White
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Only the family name is supplied; each caller picks its own size and style when it builds a
    ''' Font.
    ''' </summary>
    Public Class Fonts

        Public Shared ReadOnly Property DefaultFontName() As String
            Get
                ' Building a Font with this family on a machine that lacks it does not throw,
                ' because GDI+ substitutes a default family. A missing font therefore shows up
                ' only as a different look, not as an error.
                Return "Verdana"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Each My.Resources image property builds a new Bitmap from the resource data on every call.
    ''' Callers own the result and should dispose it, and repeated reads in paint code allocate each
    ''' time.
    ''' </summary>
    Public Class Images

        ''' <summary>
        ''' These properties are bound at compile time to the generated resource class. Renaming or
        ''' removing an image in the resource file breaks the build here rather than failing at run
        ''' time.
        ''' </summary>
        Public Shared ReadOnly Property DiskDrive() As Bitmap
            Get
                Return My.Resources.DiskDrive
            End Get
        End Property

        ''' <summary>
        ''' The image is returned as stored, with no scaling or recolouring. A caller that draws it
        ''' at another size must scale it itself.
        ''' </summary>
        Public Shared ReadOnly Property SwapDrive() As Bitmap
            Get
                Return My.Resources.SwapDrive
            End Get
        End Property

        Public Shared ReadOnly Property ManagePartitionsBox() As Bitmap
            Get
                Return My.Resources.ManagePartitionsBox
            End Get
        End Property

        Public Shared ReadOnly Property PanelBox() As Bitmap
            Get
                Return My.Resources.PanelBox
            End Get
        End Property

        Public Shared ReadOnly Property SystemDrive() As Bitmap
            Get
                Return My.Resources.SystemDrive
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The texts come from the resource file through My.Resources, which follows the current UI
    ''' culture when satellite resources exist.
    ''' </summary>
    Public Class Messages

        ''' <summary>
        ''' Each text is returned unchanged, and no placeholder filling or joining with details
        ''' happens here. The text in the resource file is exactly what callers receive.
        ''' </summary>
        Public Shared ReadOnly Property AdobeReaderRequired() As String
            Get
                Return My.Resources.AdobeReaderRequired
            End Get
        End Property

        Public Shared ReadOnly Property ConfirmCancel() As String
            Get
                Return My.Resources.ConfirmCancel
            End Get
        End Property

        Public Shared ReadOnly Property DiskPartNotInstalled() As String
            Get
                Return My.Resources.DiskPartNotInstalled
            End Get
        End Property

        Public Shared ReadOnly Property InitialRebootRequired() As String
            Get
                Return My.Resources.InitialRebootRequired
            End Get
        End Property

        Public Shared ReadOnly Property LicenseActivated() As String
            Get
                Return My.Resources.LicenseActivated
            End Get
        End Property

        Public Shared ReadOnly Property LicenseCannotReachServer() As String
            Get
                ' This property reads the resource entry named LicenseCannotReachSever; renaming
                ' that entry means changing this line too.
                Return My.Resources.LicenseCannotReachSever
            End Get
        End Property

        Public Shared ReadOnly Property LicenseCouldNotVerify() As String
            Get
                Return My.Resources.LicenseCouldNotVerify
            End Get
        End Property

        Public Shared ReadOnly Property LicenseErrorOccurred() As String
            Get
                Return My.Resources.LicenseErrorOccurred
            End Get
        End Property

        Public Shared ReadOnly Property LicenseReachedLimit() As String
            Get
                Return My.Resources.LicenseReachedLimit
            End Get
        End Property

        Public Shared ReadOnly Property LicenseRegistrationFailed() As String
            Get
                Return My.Resources.LicenseRegistrationFailed
            End Get
        End Property

        Public Shared ReadOnly Property LicenseRegistrationSucceeded() As String
            Get
                Return My.Resources.LicenseRegistrationSucceeded
            End Get
        End Property

        Public Shared ReadOnly Property LicenseWrongProduct() As String
            Get
                Return My.Resources.LicenseWrongProduct
            End Get
        End Property

        Public Shared ReadOnly Property MigrationFailed() As String
            Get
                Return My.Resources.MigrationFailed
            End Get
        End Property

        Public Shared ReadOnly Property MigrationSucceeded() As String
            Get
                Return My.Resources.MigrationSucceeded
            End Get
        End Property

        Public Shared ReadOnly Property ProceedToManagePartitions() As String
            Get
                Return My.Resources.ProceedToManagePartitions
            End Get
        End Property

        Public Shared ReadOnly Property RebootRequired() As String
            Get
                Return My.Resources.RebootRequired
            End Get
        End Property

        Public Shared ReadOnly Property RegistrationNotRequired() As String
            Get
                Return My.Resources.RegistrationNotRequired
            End Get
        End Property

        Public Shared ReadOnly Property UnusualError() As String
            Get
                Return My.Resources.UnusualError
            End Get
        End Property

        ''' <summary>
        ''' Each operation has its own Verify text, and nothing builds these texts from parts.
        ''' Adding a new operation means adding a new resource entry plus a matching property here.
        ''' </summary>
        Public Shared ReadOnly Property VerifyConvertVolume() As String
            Get
                Return My.Resources.VerifyConvertVolume
            End Get
        End Property

        Public Shared ReadOnly Property VerifyDataMigration() As String
            Get
                Return My.Resources.VerifyDataMigration
            End Get
        End Property

        Public Shared ReadOnly Property VerifyExpandVolume() As String
            Get
                Return My.Resources.VerifyExpandVolume
            End Get
        End Property

        Public Shared ReadOnly Property VerifyMoveVolume() As String
            Get
                Return My.Resources.VerifyMoveVolume
            End Get
        End Property

        Public Shared ReadOnly Property VerifyMoveAndExpandVolume() As String
            Get
                Return My.Resources.VerifyMoveAndExpandVolume
            End Get
        End Property

        ''' <summary>
        ''' Failure and success texts for each operation are separate entries. The caller decides
        ''' which outcome occurred; this class only reads the matching resource.
        ''' </summary>
        Public Shared ReadOnly Property VolumeConvertFailed() As String
            Get
                Return My.Resources.VolumeConvertFailed
            End Get
        End Property

        Public Shared ReadOnly Property VolumeConvertSuccess() As String
            Get
                Return My.Resources.VolumeConvertSuccess
            End Get
        End Property

        Public Shared ReadOnly Property VolumeExpansionFailed() As String
            Get
                Return My.Resources.VolumeExpansionFailed
            End Get
        End Property

        Public Shared ReadOnly Property VolumeExpansionSuccess() As String
            Get
                Return My.Resources.VolumeExpansionSuccess
            End Get
        End Property

        ''' <summary>
        ''' Moving a volume has two failure texts, one for an invalid partition and one for an
        ''' unknown error. Choosing between them is left to the caller.
        ''' </summary>
        Public Shared ReadOnly Property VolumeMoveInvalidPartition() As String
            Get
                Return My.Resources.VolumeMoveInvalidPartition
            End Get
        End Property

        Public Shared ReadOnly Property VolumeMoveUnknownError() As String
            Get
                Return My.Resources.VolumeMoveUnknownError
            End Get
        End Property

        Public Shared ReadOnly Property VolumeMoveSuccess() As String
            Get
                Return My.Resources.VolumeMoveSuccess
            End Get
        End Property

        ''' <summary>
        ''' The combined move-and-expand operation has its own success text rather than joining
        ''' VolumeMoveSuccess and VolumeExpansionSuccess. Editing either of those entries leaves
        ''' this one unchanged.
        ''' </summary>
        Public Shared ReadOnly Property VolumeMoveAndExpandSuccess() As String
            Get
                Return My.Resources.VolumeMoveAndExpandSuccess
            End Get
        End Property

    End Class

End Class
