' Base for the per-inspector trackers: it stores the inspector, its index and whether the item is
' new, and hooks the inspector's Close and Activate events for subclasses to override.
Option Strict On
Option Explicit On

Friend Class ItemBase
    Protected WithEvents mInspector As IFOutlook.Inspector
    Protected mNewItem As Boolean
    Protected mIndex As Integer

    Public Sub New(ByRef inspector As IFOutlook.Inspector, ByVal index As Integer, ByVal newItem As Boolean)
        mIndex = index
        mNewItem = newItem
        mInspector = inspector
    End Sub

    Protected Overridable Sub mInspector_Close() Handles mInspector.Close
        Me.Finalize()
    End Sub

    Protected Overridable Sub mInspector_Activate() Handles mInspector.Activate

    End Sub
End Class
