Public Class Splash
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private mReg As Registration

    Private Sub frmSpash_Load(ByVal sender As System.Object, ByVal e1 As System.EventArgs) Handles MyBase.Load
        Dim VersionNumbers() As String

        ' With no current registration the window shows free-registration text, an empty company
        ' name means evaluation, and otherwise the company name is shown.
        mReg = Registration.CurrentRegistration
        If mReg Is Nothing Then
            lbLicense.Text = "Licence - Free Registration"
        ElseIf mReg.Company = "" Then
            lbLicense.Text = "Unregistered - Under Evaluation"
        Else
            lbLicense.Text = "Registered to " & mReg.Company
        End If

        lbProgram.Text = ProgServices.ProgramName
        VersionNumbers = Split(Application.ProductVersion, ".")
        lbVersion.Text = "Version " & VersionNumbers(0) & "." & VersionNumbers(1) & " Build " & VersionNumbers(2)
        lFramework.Text = "Framework Version - " & System.Environment.Version.ToString
    End Sub

    Public WriteOnly Property Copyright() As String
        Set(ByVal Value As String)
            lbCopyright.Text = Value
        End Set
    End Property

    Public WriteOnly Property ProgramIcon() As String
        Set(ByVal Value As String)
            Try
                ' The value is an icon file path, and a missing or unreadable file leaves the
                ' current icon in place.
                Icon = New System.Drawing.Icon(Value)
            Catch
                'error ignore
            End Try
        End Set
    End Property

    Public WriteOnly Property Title() As String
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property

    Public WriteOnly Property ProgramImage() As String
        Set(ByVal Value As String)
            Try
                ' Stretching makes any picture fill the 48 by 48 box.
                ProgramPic.Image = System.Drawing.Image.FromFile(Value.Replace("\", "/"))
                ProgramPic.SizeMode = PictureBoxSizeMode.StretchImage
            Catch
                'error ignore
            End Try
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e1 As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
