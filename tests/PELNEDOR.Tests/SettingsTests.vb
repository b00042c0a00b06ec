Imports PELNEDOR

''' <summary>
''' Checks that values stored by Save survive a reset to defaults and come back through Load.
''' KeptSettings keeps the settings from before the test and puts them back in Finally, even when an
''' assertion fails.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub Settings_saved_to_CONFIG_XML_come_back_at_the_next_load()
        Dim kept As New KeptSettings
        Try
            With NotDLL.My_Settings
                .Load_Defaults()
                .Nome = "Anna"
                .PrintUserData = True
                .TOLERANCE_INDEX = 3
                .RATIO_EUR_CHF2 = 1.25
                .Save()
                ' Resetting before Load proves the values come from what Save stored, not from
                ' memory.
                .Load_Defaults()
                Assert.Equal("Nome", .Nome)
                .Load()
                Assert.Equal("Anna", .Nome)
                Assert.True(.PrintUserData)
                Assert.Equal(3, .TOLERANCE_INDEX)
                Assert.Equal(1.25, .RATIO_EUR_CHF2)
            End With
        Finally
            kept.PutBack()
        End Try
    End Sub
End Class
