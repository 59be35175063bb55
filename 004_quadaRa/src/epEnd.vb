Public Class epEnd
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A 4-pixel strip docked to the top and coloured ep.EndLineColor, which never takes focus.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Height = 4
        Dock = DockStyle.Top
        BackColor = ep.EndLineColor.Value
        Me.TabStop = False

    End Sub

    ''' <summary>
    ''' After ep.SetTabIndex runs on the parent form, the strip takes TabIndex Integer.MaxValue so
    ''' it sorts last.
    ''' </summary>
    Private Sub epEnd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ep.SetTabIndex(ParentForm)
        Me.TabStop = False
        Me.TabIndex = Integer.MaxValue
    End Sub
End Class
