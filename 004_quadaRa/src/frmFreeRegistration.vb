Public Class frmFreeRegistration

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Builds the registration mail from the running application's name and version, fills the
    ''' instruction text, and attaches link targets to both labels; both click handlers only open
    ''' the LinkData set here.
    ''' </summary>
    Private Sub frmFreeRegistration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim prodName As String = "Program - " & Application.ProductName
        Dim prodVersion As String = "Version - " & Application.ProductVersion
        ' Line breaks are written as %0d%0a, the percent-encoded carriage return and line feed,
        ' because the body travels inside a mailto address where a raw vbCrLf cannot appear.
        Dim sBody As String = "To quadaRa%0d%0a%0d%0a" & _
                                    "Please register me for support for the following program%0d%0a%0d%0a" & _
                                    prodName & "%0d%0a" & prodVersion & "%0d%0a%0d%0a" & _
                                    "Your Name - " & "%0d%0a" & _
                                    "Your eMail address -" & "%0d%0a" & _
                                    "Your telephone number -" & "%0d%0a%0d%0a%0d%0a%0d%0a" & _
                                    "Thank you"

        TextBox1.Text = "To request free registration of this product please send an eMail using the link below." + vbCrLf + _
                        vbCrLf + "Please supply the following information" + vbCrLf + _
                        "1. Name of the Application" + vbCrLf + _
                        "2. Your name" + vbCrLf + _
                        "3. Your eMail address" + vbCrLf + _
                        "4. Your telephone number" + vbCrLf + _
                        "You can also mail this information to the address found on our web site"

        ' Any text from index 0 to the length of the 
        ' LinkLabel's text is created as a Link and added
        ' to the LinkLabel's Links collection.
        TextBox1.SelectionLength = 0

        ' The whole label text, from index 0 to its length, becomes one link whose data is the
        ' mailto address with the subject and body appended after the product name and version.
        LinkLabel1.Links.Add(0, Len(LinkLabel1.Text), "mailto:registration@vendorco.example" & "?subject=Free Registration, " & prodName & ", " & prodVersion & "&body=" & sBody)
        ' Add a Link covering the web address.
        LinkLabel2.Links.Add(9, 27, "www.vendorco.example")

        ' Add the LinkClicked event handler.
        AddHandler LinkLabel1.LinkClicked, AddressOf Me.linkLabel1_LinkClicked
        Me.Controls.Add(LinkLabel1)

    End Sub


    ''' <summary>
    ''' Wired by AddHandler in the Load handler rather than a Handles clause, so it only fires once
    ''' Load has run.
    ''' </summary>
    Private Sub linkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        ' Mark the clicked link as visited.
        LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True

        ' Display the appropriate link based on the value of the 
        ' LinkData property of the Link object.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())

    End Sub 'linkLabel1_LinkClicked

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marking the link visited changes its display colour, and Process.Start hands the LinkData
    ''' string to the shell, which opens it with the registered default program.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Mark the clicked link as visited.
        LinkLabel2.Links(LinkLabel2.Links.IndexOf(e.Link)).Visited = True

        ' Display the appropriate link based on the value of the 
        ' LinkData property of the Link object.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
End Class
