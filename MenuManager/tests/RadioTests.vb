' Find Radio, Save, Restore and Cancel, as a user clicks them, against the radio stand-in.
Public Class RadioTests

    <Fact>
    Sub FindRadioFindsTheRadioAtItsSpeedAndSavesPortAndSpeed()
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program("TS-480", 4800)
            program.Act(AddressOf program.Main.Button1.PerformClick)
            ' The expected status has two spaces after "on", and the search gets up to 60 seconds.
            program.WaitForStatus("Radio found on  " & RadioStandIn.PortName & " at 19200", 60)
            ' The button is re-enabled and the speed box moved to 19200 once the search is over,
            ' and only then are port and speed expected in the settings.
            Assert.True(WaitFor(Function() program.Main.Button1.Enabled AndAlso program.Main.cmbPortSpeed.SelectedItem = "19200"))
            Assert.Equal(RadioStandIn.PortName, GetSetting(ProductName, "SerialPort", "SerialPort"))
            Assert.Equal("19200", GetSetting(ProductName, "SerialPort", "SerialPortSpeed"))
        End Using
    End Sub

    <Theory>
    <InlineData("FT-450")>
    <InlineData("TS-2000")>
    Sub FindRadioEndsInRadioNotFoundWhenTheRadioIsAnotherModel(ByVal chosen As String)
        Using radio As New RadioStandIn("TS-480", 19200), program As New Program(chosen, 4800)
            program.Act(AddressOf program.Main.Button1.PerformClick)
            program.WaitForStatus("Radio not found.", 90)
        End Using
    End Sub

    ' The replies a radio in this state gives to the reads of a Save, in the order Save reads them.
    Private Function Replies(ByVal model As String, ByVal state() As String) As String()
        Return state.Select(Function(line)
                                Dim fields() As String = line.Split(" "c)
                                ' Each state line is split on spaces, and a line whose first field
                                ' is not "M" becomes EX plus its next two fields: for example "X
                                ' 012 3" gives "EX0123;".
                                If fields(0) <> "M" Then Return "EX" & fields(1) & fields(2) & ";"
                                If fields(2) = "?" Then Return "?;"
                                ' On a memory line, TS models get an extra "0" and the second
                                ' field is padded to three digits: "M 7 ABC" gives "MR0007ABC;"
                                ' for a TS and "MR007ABC;" otherwise.
                                Return "MR" & If(model.StartsWith("TS"), "0", "") & fields(1).PadLeft(3, "0"c) & fields(2) & ";"
                            End Function).ToArray
    End Function

    <Theory>
    <InlineData("FT-450")>
    <InlineData("TS-480")>
    <InlineData("TS-570")>
    <InlineData("TS-2000")>
    Sub SaveWritesTheRadiosStateAndRestoreWritesItBack(ByVal model As String)
        Dim saved As String = TempFile(".txt")
        Dim state As String = TempFile(".state")
        Dim original() As String
        Using radio As New RadioStandIn(model, 38400, state), program As New Program(model)
            original = radio.State
            program.Act(AddressOf program.Main.Button2.PerformClick)
            AnswerFileDialog(saved)
            program.WaitForStatus("Done", 180)
        End Using
        ' Lines beginning with ";" are the file's header, and each other line is compared by its
        ' text after the first comma, so "Menu A000,EX00000009;" counts as "EX00000009;".
        Assert.Equal(Replies(model, original), File.ReadAllLines(saved).Where(Function(l) Not l.StartsWith(";")).Select(Function(l) l.Substring(l.IndexOf(",") + 1)))
        ' Appending "9" to every line not ending in "?" changes the radio's state, so the final
        ' check passes only if Restore writes each saved value back.
        File.WriteAllLines(state, original.Select(Function(l) If(l.EndsWith("?"), l, l & "9")))
        Using radio As New RadioStandIn(model, 38400, state), program As New Program(model)
            program.Act(AddressOf program.Main.Button3.PerformClick)
            AnswerFileDialog(saved)
            program.WaitForStatus("Done", 180)
        End Using
        Assert.Equal(original, File.ReadAllLines(state))
    End Sub

    <Fact>
    Sub RestoreOfAnotherModelsFileWritesNothing()
        Dim other As String = TempFile(".txt")
        ' The header names an FT-450 while the radio is a TS-480, so Restore must reject the file.
        File.WriteAllLines(other, {";RenriRex Menu Saver", ";Radio Type : FT-450", "Menu A000,EX00000009;"})
        Using radio As New RadioStandIn("TS-480", 38400), program As New Program("TS-480")
            Dim before() As String = radio.State
            program.Act(AddressOf program.Main.Button3.PerformClick)
            AnswerFileDialog(other)
            program.WaitForStatus("File does not appear to be a valid file.")
            ' The state must match the copy taken before the click, showing that nothing was
            ' written.
            Assert.Equal(before, radio.State)
        End Using
    End Sub

    <Fact>
    Sub CancelStopsASaveAndEnablesTheButtonsAgain()
        Using radio As New RadioStandIn("TS-2000", 38400), program As New Program("TS-2000")
            program.Act(AddressOf program.Main.Button2.PerformClick)
            AnswerFileDialog(TempFile(".txt"))
            ' Waiting for a "Reading" status makes sure the save is running before Cancel
            ' (Button5) is clicked.
            Assert.True(WaitFor(Function() program.Main.StatusLabel1.Text.StartsWith("Reading")))
            program.Act(AddressOf program.Main.Button5.PerformClick)
            program.WaitForStatus("Canceled")
            Assert.True(program.Main.Button2.Enabled AndAlso program.Main.Button3.Enabled AndAlso program.Main.Panel1.Enabled)
        End Using
    End Sub

End Class
