Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>The registration check (J8), the e-mail request (J9), Encrypt and Decrypt (J14), the About box (J7) and show_ribbon (J11).</summary>
Public Class RegistrationTests

    <Fact>
    Sub J8_Check_CancelStopsTheJobsBehindIt()
        ' One plug-in instance serves all three commands. Each command shows the registration form
        ' again, so a Cancel answer is queued before every call.
        Dim plugIn As New velteza.velteza
        Answer(Of frmRegisterEnter)(Sub(f) f.cmdCancel.PerformClick())
        ' After a cancelled check, velvilix_ReadExcelFile and VelvilixHydrocad return 0 and
        ' GetVelvilixHydrocad returns Nothing.
        Assert.Equal(0, plugIn.velvilix_ReadExcelFile(New ResultBuffer))
        Answer(Of frmRegisterEnter)(Sub(f) f.cmdCancel.PerformClick())
        Assert.Equal(0, plugIn.VelvilixHydrocad(New ResultBuffer))
        Answer(Of frmRegisterEnter)(Sub(f) f.cmdCancel.PerformClick())
        Assert.Null(plugIn.GetVelvilixHydrocad(New ResultBuffer))
    End Sub

    <Fact>
    Sub J8_RegisterEnter_RefusesACodeThatDoesNotMatchTheEmail()
        ' The stored email and code are saved first so the machine's registry can be put back. The
        ' code is only compared afterwards, since a refused code must leave it untouched.
        Dim savedEmail As String = TryGetRegistryString("Software\VelteZa", "email")
        Dim savedCode As String = TryGetRegistryString("Software\VelteZa", "registration")
        ' A known address is written so that the form has a value to show in txtEmail.
        TryWriteRegistryString("Software\VelteZa", "email", "someone@example.com")
        Try
            Dim shownEmail As String = Nothing
            Dim messages As New List(Of String)
            Dim form As New frmRegisterEnter
            ' This answer runs while ShowDialog blocks: it reads the shown address, types a wrong
            ' code, presses Register and then Cancel, which closes the form.
            Answer(Of frmRegisterEnter)(Sub(f)
                                            shownEmail = f.txtEmail.Text
                                            f.txtRegistration.Text = "not a registration code"
                                            ' The catcher is set just before Register, so the
                                            ' mismatch message box is captured and dismissed
                                            ' instead of stopping the test.
                                            CloseMessage(messages)
                                            f.cmdRegister.PerformClick()
                                            f.cmdCancel.PerformClick()
                                        End Sub)
            form.ShowDialog()
            Assert.Equal("someone@example.com", shownEmail)
            Assert.Equal({"Registration Code does not match the Email Address"}, messages)
            ' After a refused code followed by Cancel, the form reports no completed registration
            ' and is no longer visible.
            Assert.False(form.WasRegistrationCompleted)
            Assert.False(form.Visible)
            ' The value must equal what was there before, Nothing included when no code had been
            ' stored.
            Assert.Equal(savedCode, TryGetRegistryString("Software\VelteZa", "registration"))
        Finally
            ' Nothing means no email existed beforehand, so the value is deleted rather than
            ' written back as empty text.
            If savedEmail Is Nothing Then
                TryDeleteRegistryValue("Software\VelteZa", "email")
            Else
                TryWriteRegistryString("Software\VelteZa", "email", savedEmail)
            End If
        End Try
    End Sub

    <Fact>
    Sub J9_RegisterEmail_AsksSupportForACodeForTheAddress()
        Dim messages As New List(Of String)
        ' Both flags are set inside the nested answer, because the email form's visibility can
        ' only be seen while its own dialog is running.
        Dim refusedStaysOpen, sentHides As Boolean
        Answer(Of frmRegisterEnter)(Sub(f)
                                        ' The frmRegisterEmail answer is queued inside the
                                        ' frmRegisterEnter answer, since the email form opens only
                                        ' when cmdEmail is clicked.
                                        Answer(Of frmRegisterEmail)(Sub(e)
                                                                        CloseMessage(messages)
                                                                        ' The first OK, with no address, is refused and the
                                                                        ' form stays open. The second OK, with an address,
                                                                        ' sends the request and hides the form.
                                                                        e.cmdOk.PerformClick()
                                                                        refusedStaysOpen = e.Visible
                                                                        e.txtEmail.Text = "someone@example.com"
                                                                        CloseMessage(messages)
                                                                        e.cmdOk.PerformClick()
                                                                        sentHides = Not e.Visible
                                                                    End Sub)
                                        f.cmdEmail.PerformClick()
                                        ' Hide ends the enter form's ShowDialog once the email
                                        ' form has finished.
                                        f.Hide()
                                    End Sub)
        Call New frmRegisterEnter().ShowDialog()
        Assert.True(refusedStaysOpen)
        Assert.True(sentHides)
        ' Mono opens no mailto: link, so the form shows the request that the mail message holds.
        Assert.Equal({"Please enter the e-mail address to register",
                      "Could not open a new mail message. Please send this to support@stormsupplier.example:" & vbCrLf &
                      "Please send me a registration code for the e-mail address someone@example.com"}, messages)
    End Sub

    <Fact>
    Sub J14_EncryptGivesThreeDigitsACharacterAndDecryptGivesTheTextBack()
        Dim form As New frmRegisterEnter
        ' "Hello, World" has 12 characters, so three digits each gives the 36 digits the pattern
        ' demands, and Decrypt must return the exact text.
        Dim secret As String = form.Encrypt("Hello, World")
        Assert.Matches("^\d{36}$", secret)
        Assert.Equal("Hello, World", form.Decrypt(secret))
    End Sub

    <Fact>
    Sub J7_About_ListsVersionRegistrationAndStringArgumentsAndCopiesThem()
        Dim rows As New List(Of String)
        Dim copied As String = Nothing
        Answer(Of frmAbout)(Sub(f)
                                ' Each row of the details list is flattened to "text|subitem" so
                                ' that names and values compare as plain strings.
                                rows.AddRange(f.cboDetails.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "|" & i.SubItems(1).Text))
                                ' The clipboard is read while the form is still open, right after
                                ' Button1 copies the details.
                                f.Button1.PerformClick()
                                copied = Clipboard.GetText()
                                f.cmdOk.PerformClick()
                            End Sub)
        ' Only the text arguments make a row: the expected "Module|2026" pairs the two texts
        ' across the Int16 that sits between them.
        Dim args As New ResultBuffer
        args.Add(New TypedValue(LispDataType.Text, "Module"))
        args.Add(New TypedValue(LispDataType.Int16, 5))
        args.Add(New TypedValue(LispDataType.Text, "2026"))
        Call New velteza.velteza().Velvilix_net_About(args)
        Assert.Equal({"Version Number|2.6", "This has not been registered.|", "Module|2026"}, rows.Take(3))
        ' There are four rows in all, and only the first three are pinned down here.
        Assert.Equal(4, rows.Count)
        ' StartsWith is used because the copied text goes on past the three rows checked. In the
        ' copy, a name and its value are joined by a space and rows by CRLF.
        Assert.StartsWith("Version Number V 2.6" & vbCrLf & "This has not been registered. " & vbCrLf & "Module 2026" & vbCrLf, copied)

        ' Called from LISP without arguments, the function gets no buffer at all.
        Dim shown As Boolean
        Answer(Of frmAbout)(Sub(f)
                                shown = True
                                f.cmdOk.PerformClick()
                            End Sub)
        ' Passing Nothing mirrors a LISP call without arguments, and the About form must still
        ' appear.
        Call New velteza.velteza().Velvilix_net_About(Nothing)
        Assert.True(shown)
    End Sub

    <Fact>
    Sub J11_ShowRibbon_ReadsTheWorkspace()
        ' Only that no exception escapes is checked; the ribbon's state is not asserted.
        Assert.Null(Record.Exception(Sub() velteza.velteza.HideShowHomeTabInCurrentWorkspace(New ResultBuffer)))
    End Sub

End Class
