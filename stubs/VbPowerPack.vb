' Stand-in for the VbPowerPack control library (a third-party Windows Forms pack, not available here):
' the program only declares an EnhancedTreeView field and keeps FileSystemTreeRootNode values.

Namespace VbPowerPack

    Public Class EnhancedTreeView
        Inherits System.Windows.Forms.TreeView
    End Class

    ''' <summary>A tree node standing for the root folder of a file system.</summary>
    Public Class FileSystemTreeRootNode
        Inherits System.Windows.Forms.TreeNode
    End Class

End Namespace
