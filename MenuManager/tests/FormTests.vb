' Start, Settings, About and Exit, through Form1 as the program's start creates it.
Public Class FormTests

    <Fact>
    Sub StartOpensTheWindowReadyWithTheSavedRadioPortAndSpeed()
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program("TS-590", 57600)
            Assert.Equal("TS-590", program.Main.cmbRadio.SelectedItem)
            Assert.Equal(RadioStandIn.PortName, program.Main.cmbPort.SelectedItem)
            Assert.Equal("57600", program.Main.cmbPortSpeed.SelectedItem)
            Assert.Contains(RadioStandIn.PortName, program.Main.cmbPort.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Sub ChoosingARadioTypeSavesItAndEnablesTheHandshakeBoxOnlyForTSRadios()
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program("TS-480")
            ' Act runs the change on the window's thread, as a user's choice would, and the new
            ' type is expected in the settings at once.
            program.Act(Sub() program.Main.cmbRadio.SelectedItem = "FT-950")
            Assert.Equal("FT-950", GetSetting(ProductName, "SerialPort", "Radio"))
            ' FT-950 disables the handshake box and TS-870 enables it again, so both directions of
            ' the switch are checked.
            Assert.False(program.Main.chkHandshake.Enabled)
            program.Act(Sub() program.Main.cmbRadio.SelectedItem = "TS-870")
            Assert.Equal("TS-870", GetSetting(ProductName, "SerialPort", "Radio"))
            Assert.True(program.Main.chkHandshake.Enabled)
        End Using
    End Sub

    <Fact>
    Sub AboutOpensTheAboutDialogWithNameAndVersion()
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program()
            ' BeginInvoke rather than Act's Invoke, so this thread is not held while the click and
            ' whatever it opens run, and the dialog is then polled for among the open forms.
            program.Main.BeginInvoke(New Action(AddressOf program.Main.AboutToolStripMenuItem.PerformClick))
            Dim about As frmAbout = Nothing
            Assert.True(WaitFor(Function()
                        about = Application.OpenForms.OfType(Of frmAbout).FirstOrDefault
                        Return about IsNot Nothing AndAlso about.Visible
                    End Function))
            Assert.Equal(ProductName, about.lblProductName.Text)
            ' Only the first five characters are compared, matching the cut that frmAbout_Load
            ' makes.
            Assert.Contains(ProductVersion.Substring(0, 5), about.lblVersion.Text)
            about.BeginInvoke(New Action(AddressOf about.OKButton.PerformClick))
            ' The OK click is posted to the dialog's thread and the test waits until the dialog is
            ' hidden.
            Assert.True(WaitFor(Function() Not about.Visible))
        End Using
    End Sub

    <Fact>
    Sub ExitEndsTheProgram()
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program()
            program.Main.BeginInvoke(New Action(AddressOf program.Main.Button4.PerformClick))
            ' Ended is True only if the entry point returned within 10 seconds and the start
            ' thread set Done.
            Assert.True(program.Ended())
        End Using
    End Sub

End Class
