''' <summary>
''' Starts the application through its real entry point, closes the first open form from a one-shot
''' Idle handler, and checks that the form was visible and settings were saved exactly once.
''' </summary>
Public Class AppTests

    <Fact>
    Public Sub RunShowsMainFormAndSavesSettingsOnceOnExit()
        Dim saves = 0, shown = False
        AddHandler Global.My.Settings.SettingsSaving, Sub() saves += 1
        Dim close As EventHandler = Nothing
        close = Sub()
                    ' The handler unhooks itself first so that later idle cycles don't run it
                    ' again.
                    RemoveHandler System.Windows.Forms.Application.Idle, close
                    Dim form = System.Windows.Forms.Application.OpenForms(0)
                    shown = form.Visible
                    form.Close()
                End Sub
        AddHandler System.Windows.Forms.Application.Idle, close
        ' Run blocks until the application exits, so the assertions below see the final values.
        Global.My.MyProject.Application.Run(New String() {})
        Assert.True(shown)
        Assert.Equal(1, saves)
    End Sub
End Class
