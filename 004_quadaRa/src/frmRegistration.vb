''' <summary>
''' Asks for the registered company name and the registration key. RegComp and RegKey give the
''' typed values back after OK; both stay empty when the dialog is cancelled.
''' </summary>
Public Class frmRegistration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Kept as fields rather than locals because cmdOK_Click reads them after the constructor has
    ''' returned; the labels and buttons are only needed while the form is built.
    ''' </summary>
    Private txtCompany As New TextBox
    Private txtKey As New TextBox
    ''' <summary>
    ''' Starting at "" means RegComp and RegKey never return Nothing, even when the form closes
    ''' through Cancel, Escape or the title bar without cmdOK_Click running.
    ''' </summary>
    Private mRegComp As String = ""
    Private mRegKey As String = ""

    Public Sub New()
        MyBase.New()
        Dim lblCompany As New Label, lblKey As New Label
        Dim cmdOK As New Button, cmdCancel As New Button
        lblCompany.Text = "Company name"
        lblCompany.SetBounds(8, 12, 100, 20)
        txtCompany.SetBounds(112, 10, 240, 20)
        lblKey.Text = "Registration key"
        lblKey.SetBounds(8, 40, 100, 20)
        txtKey.SetBounds(112, 38, 240, 20)
        cmdOK.Text = "OK"
        cmdOK.SetBounds(196, 70, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.SetBounds(277, 70, 75, 23)
        ' Cancel needs no handler, because its DialogResult closes the modal form by itself;
        ' CancelButton makes Escape press it and AcceptButton makes Enter press OK.
        cmdCancel.DialogResult = DialogResult.Cancel
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
        Controls.AddRange(New Control() {lblCompany, txtCompany, lblKey, txtKey, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        ClientSize = New Size(362, 102)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Text = "Registration"
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Trim drops outer spaces, so "  A B " is stored as "A B" and a field of only spaces gives
        ' "".
        mRegComp = Trim(txtCompany.Text)
        mRegKey = Trim(txtKey.Text)
        ' OK has no DialogResult of its own, so the values are stored first; setting the form's
        ' DialogResult then closes it and makes ShowDialog return OK.
        DialogResult = DialogResult.OK
    End Sub

    Public ReadOnly Property RegComp() As String
        Get
            Return mRegComp
        End Get
    End Property

    Public ReadOnly Property RegKey() As String
        Get
            Return mRegKey
        End Get
    End Property
End Class
