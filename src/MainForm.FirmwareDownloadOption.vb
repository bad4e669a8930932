#Region "Imports"
Imports System.Deployment.Application

Imports SOLROTIA.Common.Data.UserSession
Imports SOLROTIA.Common.Data
Imports SOLROTIA.Common.Utils

Imports System.Timers
Imports System.Management
Imports SOLROTIA.Common.ProductUpdate.Update

Imports System.Drawing.Drawing2D
Imports SOLROTIA.Common.ProductUpdate
Imports Infragistics.Win.UltraWinTree
Imports SOLROTIA.Common.Data.DriveBay
Imports System.Security.Principal

#End Region
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so any MainForm method with a Handles clause naming this radio button
    ''' receives its events; Friend lets code in the same assembly read or set it.
    ''' </summary>
    Friend WithEvents RbUpgrateFromSolrotiaWebSite As System.Windows.Forms.RadioButton
End Class
