' Stand-in for Messir.Windows.Forms.TabStrip and TabStripButton: a strip of tab buttons.
Namespace Global.Messir.Windows.Forms
    Public Class TabStrip
        Inherits System.Windows.Forms.ToolStrip

        Private mSelectedTab As TabStripButton

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>Which side the tab buttons face; kept as set.</summary>
        Public Property FlipButtons As Boolean
        Public Property UseVisualStyles As Boolean

        Public Property RenderStyle As System.Windows.Forms.ToolStripRenderMode
            Get
                Return RenderMode
            End Get
            Set(ByVal value As System.Windows.Forms.ToolStripRenderMode)
                RenderMode = value
            End Set
        End Property

        ''' <summary>The checked tab button; setting it unchecks the other tab buttons of the strip.</summary>
        Public Property SelectedTab As TabStripButton
            Get
                Return mSelectedTab
            End Get
            Set(ByVal value As TabStripButton)
                mSelectedTab = value
                For Each it As System.Windows.Forms.ToolStripItem In Items
                    If TypeOf it Is TabStripButton Then CType(it, TabStripButton).Checked = (it Is value)
                Next
            End Set
        End Property

        ''' <summary>The item whose ItemClicked was raised last, so its Click that follows does not raise it again.</summary>
        Friend mItemClicked As System.Windows.Forms.ToolStripItem

        Protected Overrides Sub OnItemClicked(ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
            mItemClicked = e.ClickedItem
            If TypeOf e.ClickedItem Is TabStripButton Then SelectedTab = CType(e.ClickedItem, TabStripButton)
            MyBase.OnItemClicked(e)
        End Sub

        Friend Sub ItemClick(ByVal item As TabStripButton)
            If mItemClicked IsNot item Then OnItemClicked(New System.Windows.Forms.ToolStripItemClickedEventArgs(item))
            mItemClicked = Nothing
        End Sub
    End Class

    ''' <summary>A tab button; a click, by mouse or PerformClick, selects it in its TabStrip and raises the strip's ItemClicked.</summary>
    Public Class TabStripButton
        Inherits System.Windows.Forms.ToolStripButton

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MyBase.OnClick(e)
            If TypeOf Owner Is TabStrip Then CType(Owner, TabStrip).ItemClick(Me)
        End Sub
    End Class
End Namespace
