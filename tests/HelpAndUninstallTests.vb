Imports System.IO

''' <summary>
''' Remove.Go reads the data folder from XDG_CONFIG_HOME, which these tests point elsewhere, so they
''' run alone.
''' </summary>
<CollectionDefinition("HelpAndUninstall", DisableParallelization:=True)>
Public Class HelpAndUninstallCollection
End Class

''' <summary>
''' Help > Registration, the uninstaller (Remove.Go) and the installer class InstallerHelp. A timer
''' answers each modal box as a user would, so no test waits on a dialog.
''' </summary>
<Collection("HelpAndUninstall")>
Public Class HelpAndUninstallTests
    Inherits ProgramSetup

    Private Shared mAnswer As DialogResult

    ''' <summary>
    ''' Fills the registration dialog with a made-up company and key and presses OK; any other box
    ''' gets mAnswer.
    ''' </summary>
    Private Shared Sub AnswerBox(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms
            If TypeOf f Is quadaRa.frmRegistration Then
                Dim Values() As String = {"Made Up Ltd", "ABCDEFGHIJKL"}
                Dim i As Integer = 0
                For Each c As Control In f.Controls
                    If TypeOf c Is TextBox Then c.Text = Values(i) : i += 1
                Next
                CType(f.AcceptButton, Button).PerformClick()
                Exit For
            ElseIf f.Modal Then
                f.DialogResult = mAnswer
                Exit For
            End If
        Next
    End Sub

    Private Shared Function Answering() As Timer
        Dim t As New Timer
        t.Interval = 200
        AddHandler t.Tick, AddressOf AnswerBox
        t.Start()
        Return t
    End Function

    <Fact>
    Public Sub RegistrationRefusesMadeUpKeyAndKeepsTrial()
        Dim Program As String = quadaRa.ProgServices.ProgramName
        quadaRa.Config.SaveEncryptedSetting(Program, "Registration", "Key1", "")
        quadaRa.Config.SaveEncryptedSetting(Program, "Registration", "Key2", "")
        quadaRa.Config.SaveEncryptedSetting(Program, "Registration", "Key3", CStr(Today.AddDays(-10)))
        ' As frmMain.frmMenu_Load and MenuHelpRegistration_Click do.
        Dim Reg As New quadaRa.Registration(60)
        mAnswer = DialogResult.OK
        Dim t As Timer = Answering()
        Reg.HelpRegistration()
        t.Dispose()

        Assert.Equal("", quadaRa.Config.GetDecryptedSetting(Program, "Registration", "Key1"))
        Assert.Equal("", quadaRa.Config.GetDecryptedSetting(Program, "Registration", "Key2"))
        Assert.Equal("", Reg.Company)
        Assert.Equal(50, Reg.DaysLeft)
        Assert.True(Reg.ValidLicense)
    End Sub

    <Fact>
    Public Sub RemoveGoDeletesOnlyApplicationConfigXmlOnNo()
        Dim OldConfigHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim Home As String = NewFolder()
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Home)
        Try
            Dim Data As String = quadaRa.Functions.File.AppDataPath()
            Assert.StartsWith(Home, Data)
            ' Both matches are case-sensitive, so the upper-case name stays.
            Dim Names() As String = {"application_config.xml", "application_config1.xml", "Application_Config2.XML", "application.log", "notes.xml"}
            For Each Name As String In Names
                System.IO.File.WriteAllText(Path.Combine(Data, Name), "x")
            Next
            Dim t As Timer = Answering()
            ' Yes (a newer version follows) keeps every file.
            mAnswer = DialogResult.Yes
            quadaRa.BaseUninStall.Remove.Go("Menu Designer", "{1A2FD3A6-F2A6-4045-AC8E-F7F96B79EB7F}")
            Assert.Equal(5, Directory.GetFiles(Data).Length)
            mAnswer = DialogResult.No
            quadaRa.BaseUninStall.Remove.Go("Menu Designer", "{1A2FD3A6-F2A6-4045-AC8E-F7F96B79EB7F}")
            t.Dispose()

            Dim Left() As String = Directory.GetFiles(Data)
            For i As Integer = 0 To Left.Length - 1
                Left(i) = Path.GetFileName(Left(i))
            Next
            Array.Sort(Left, StringComparer.Ordinal)
            Assert.Equal(New String() {"Application_Config2.XML", "application.log", "notes.xml"}, Left)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfigHome)
        End Try
    End Sub

    ''' <summary>
    ''' Plays the Windows installer's part, which Mono's installutil can't: the shipped help.con is
    ''' copied into a program folder, and the context carries assemblypath as a Windows path, set
    ''' after the context is made, since Mono's InstallContext lowercases the values given to its
    ''' constructor. Every page expanded must equal the shipped page of that name. Uninstall gets
    ''' the state Install saved.
    ''' </summary>
    <Fact>
    Public Sub InstallerHelpExpandsHelpAndUninstallRemovesHelpLogAndTips()
        Dim Pages As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "help")
        Dim Dir As String = Directory.CreateDirectory(Path.Combine(NewFolder(), "MenuDesigner")).FullName
        System.IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "help.con"), Dir & "/help.con")
        Dim Installer As Object = GetType(MenuDesigner.frmMain).Assembly.CreateInstance("MenuDesigner.InstallerHelp")
        Installer.Context = Activator.CreateInstance(Installer.GetType.GetProperty("Context").PropertyType)
        Installer.Context.Parameters("assemblypath") = Dir.Replace("/", "\") & "\MenuDesigner.exe"
        Dim State As New Hashtable
        mAnswer = DialogResult.OK
        Dim t As Timer = Answering()
        Installer.Install(State)
        For Each Page As String In Directory.GetFiles(Dir & "/help")
            Assert.Equal(System.IO.File.ReadAllBytes(Path.Combine(Pages, Path.GetFileName(Page))), System.IO.File.ReadAllBytes(Page))
        Next
        Assert.Equal(Directory.GetFiles(Pages).Length, Directory.GetFiles(Dir & "/help").Length)

        Directory.CreateDirectory(Dir & "/tips")
        System.IO.File.WriteAllText(Dir & "/tips/tip1.rtf", "x")
        System.IO.File.WriteAllText(Dir & "/application20240101120000.log", "x")
        Installer.Uninstall(State)
        t.Dispose()
        Assert.Empty(Directory.GetFiles(Dir & "/help"))
        Assert.Empty(Directory.GetFiles(Dir & "/tips"))
        Assert.Equal(New String() {Dir & "/help.con"}, Directory.GetFiles(Dir))
    End Sub
End Class
