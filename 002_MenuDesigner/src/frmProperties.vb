Public Class frmProperties

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Properties "

    ''' <summary>
    ''' Stays Nothing until InitialStatus runs, and until then both status methods do nothing.
    ''' </summary>
    Private m_MenuTree As ixberoThisApp.MenuTree

#End Region

#Region " Public Methods "
    ''' <summary>
    ''' The old status panel is cleared and a new one is built in Panel2, with layout suspended
    ''' while that happens.
    ''' </summary>
    Public Sub DisplayStatus()
        If Not m_MenuTree Is Nothing Then
            Me.SuspendLayout()
            m_MenuTree.ClearStatusPanel(Me.Panel2)
            m_MenuTree.CreateStatusPanel(Me.Panel2)
            Me.ResumeLayout(False)
        End If
    End Sub

    Public Sub UpdateDisplayStatus()
        If Not m_MenuTree Is Nothing Then
            m_MenuTree.UpdateStatusEditPanel()
        End If
    End Sub

    ''' <summary>
    ''' Must be called before the other methods; it stores the tree and draws its status at
    ''' once.
    ''' </summary>
    Public Sub InitialStatus(ByVal Tree As ixberoThisApp.MenuTree)
        m_MenuTree = Tree
        Me.DisplayStatus()
    End Sub

#End Region


End Class
