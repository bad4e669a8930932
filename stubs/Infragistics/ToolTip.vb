' Stand-in for Infragistics.Win.UltraWinToolTip (Infragistics NetAdvantage, commercial, not available
' here): UltraToolTipManager shows each control's UltraToolTipInfo through a Windows Forms ToolTip.

Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinToolTip

    Public Class UltraToolTipInfo
        Public ReadOnly ToolTipText As String
        Public ReadOnly ToolTipImage As Infragistics.Win.ToolTipImage
        Public ReadOnly ToolTipTitle As String
        Public ReadOnly Enabled As Infragistics.Win.DefaultableBoolean

        Public Sub New(ByVal toolTipText As String, ByVal toolTipImage As Infragistics.Win.ToolTipImage, ByVal toolTipTitle As String, ByVal enabled As Infragistics.Win.DefaultableBoolean)
            Me.ToolTipText = toolTipText
            Me.ToolTipImage = toolTipImage
            Me.ToolTipTitle = toolTipTitle
            Me.Enabled = enabled
        End Sub
    End Class

    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly _toolTip As New System.Windows.Forms.ToolTip
        Private ReadOnly _infos As New Dictionary(Of Control, UltraToolTipInfo)

        Public Sub New(ByVal container As IContainer)
            _toolTip.ShowAlways = True
            AddHandler _toolTip.Popup, AddressOf ToolTip_Popup
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Gives the control its tip; a disabled or empty info removes it.</summary>
        Public Sub SetUltraToolTip(ByVal control As Control, ByVal info As UltraToolTipInfo)
            If control Is Nothing Then Return
            If info Is Nothing OrElse info.Enabled = Infragistics.Win.DefaultableBoolean.False OrElse String.IsNullOrEmpty(info.ToolTipText) Then
                If _infos.Remove(control) Then RemoveHandler control.MouseDown, AddressOf Control_MouseDown
                _toolTip.SetToolTip(control, Nothing)
                Return
            End If
            Dim previous As UltraToolTipInfo = Nothing
            If Not _infos.TryGetValue(control, previous) Then AddHandler control.MouseDown, AddressOf Control_MouseDown
            _infos(control) = info
            ' The program refreshes its tips every second: the same text again leaves a tip that is up alone.
            If previous Is Nothing OrElse previous.ToolTipText <> info.ToolTipText Then
                _toolTip.SetToolTip(control, info.ToolTipText)
            End If
        End Sub

        Public Function GetUltraToolTip(ByVal control As Control) As UltraToolTipInfo
            Dim info As UltraToolTipInfo = Nothing
            If control IsNot Nothing AndAlso _infos.TryGetValue(control, info) Then Return info
            Return Nothing
        End Function

        ''' <summary>A click closes the tip (the click may bring up another panel over the control).</summary>
        Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            _toolTip.Hide(DirectCast(sender, Control))
        End Sub

        ''' <summary>True when the topmost control under the mouse pointer is the control or one of its children.</summary>
        Private Shared Function IsUnderPointer(ByVal control As Control) As Boolean
            If control Is Nothing OrElse Not control.Visible Then Return False
            Dim top As Control = control.TopLevelControl
            If top Is Nothing Then Return True
            Dim current As Control = top
            Do
                Dim p As Point = current.PointToClient(System.Windows.Forms.Control.MousePosition)
                Dim child As Control = current.GetChildAtPoint(p, GetChildAtPointSkip.Invisible)
                If child Is Nothing Then Exit Do
                current = child
            Loop
            While current IsNot Nothing
                If current Is control Then Return True
                current = current.Parent
            End While
            Return False
        End Function

        ''' <summary>Title and icon follow the info of the control whose tip opens.</summary>
        Private Sub ToolTip_Popup(ByVal sender As Object, ByVal e As PopupEventArgs)
            Dim info As UltraToolTipInfo = GetUltraToolTip(e.AssociatedControl)
            If info Is Nothing Then Return
            If Not IsUnderPointer(e.AssociatedControl) Then
                ' Another panel was brought over the control meanwhile: no tip.
                e.Cancel = True
                Return
            End If
            _toolTip.ToolTipTitle = If(info.ToolTipTitle, "")
            ' As in Windows Forms, the icon goes with a title only.
            If _toolTip.ToolTipTitle <> "" AndAlso info.ToolTipImage = Infragistics.Win.ToolTipImage.Info Then
                _toolTip.ToolTipIcon = ToolTipIcon.Info
            Else
                _toolTip.ToolTipIcon = ToolTipIcon.None
            End If
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _toolTip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
