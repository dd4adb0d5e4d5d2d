Partial Class ToolTipListView
    Inherits System.Windows.Forms.ListView

    'ToolTipListView overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If

            If Not (mToolTip Is Nothing) Then
                mToolTip.Dispose()
                mDelayTimer.Dispose()
                mAutoPopTimer.Dispose()
            End If
            mToolTip = Nothing
            mDelayTimer = Nothing
            mAutoPopTimer = Nothing
            mCurRect = Nothing
            mToolTipTexts = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        '
        'ToolTipListView
        '
    End Sub

End Class
