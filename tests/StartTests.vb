''' <summary>
''' Shows the main window with the tip of the day's startup setting off, then checks that it built
''' at least seven menus and a trial registration with days left.
''' </summary>
Public Class StartTests
    Inherits ProgramSetup

    <Fact>
    Public Sub MainWindowLoadsWithItsMenusAndTrialRunning()
        quadaRa.Config.SaveSetting("Menu Designer", "TipOfTheDay", "Startup", "Off")
        Using Main As New MenuDesigner.frmMain()
            Main.Show()
            Application.DoEvents()
            Assert.True(Main.Menu.MenuItems.Count >= 7)
            Assert.NotNull(quadaRa.Registration.CurrentRegistration)
            Assert.True(quadaRa.Registration.CurrentRegistration.DaysLeft > 0)
            Main.Close()
        End Using
    End Sub

End Class
