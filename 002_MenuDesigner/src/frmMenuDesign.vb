Public Class frmMenuDesign

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Gives callers the MenuPanel, which fills the form, as the container where they place
    ''' their controls.
    ''' </summary>
    Public ReadOnly Property Panel() As System.Windows.Forms.Panel
        Get
            Panel = MenuPanel
        End Get
    End Property

End Class
