''' <summary>From the address step through Central Services: the phone, password and profile steps.</summary>
<Collection("wizard")>
Public Class PhoneStepTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own server on a fresh port with its own copy of the data. xUnit creates
    ''' one instance per test and calls Dispose after it.
    ''' </summary>
    Private ReadOnly mServer As New StandIn

    Public Sub New()
        ClearRegistry()
    End Sub

    ''' <summary>
    ''' Dispose kills the server process and deletes its data copy.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mServer.Dispose()
    End Sub

    <Fact>
    Public Sub ThePhoneStepListsTheUsersAndTheRightPasswordLeadsToTheProfile()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                ' This clicks past the intro and enters localhost, unsecured, on the server's
                ' port, so the wizard queries this test's server.
                NextFromAddress(form, False, mServer.Port)
                Assert.Equal("fraStepPhoneNumber", ShownStep(form))
                ' Entries read "name (number)" and are ordered by name rather than by number, so
                ' 1003 comes before 1002.
                Assert.Equal({"Dupont Jean (1001)", "Leroy Paul (1003)", "Martin Claire (1002)"}, form.cmbPhoneNumber.Items.Cast(Of String)().ToArray())
                ' A wrong password keeps the phone step open and reports the error on the form,
                ' not in a box.
                LogIn(form, "Dupont Jean (1001)", "9999")
                Assert.Equal("fraStepPhoneNumber", ShownStep(form))
                Assert.Equal("Invalid Password", form.lbPhoneNumberMessage.Text)
                LogIn(form, "Dupont Jean (1001)", "1234")
                Assert.Equal("fraStepProfile", ShownStep(form))
                ' After login the profile step preselects option 1, Pro.
                Assert.True(form._OptionProfile_1.Checked)
                Assert.Equal("Dupont Jean (1001)", form.lbIdentification.Text)
                Assert.Equal("Physical set", form.lbPhoneSetType.Text)
            End Sub))
    End Sub

    <Fact>
    Public Sub APasswordToChangeIsCheckedThenChangedOnTheServer()
        ' Declared outside the lambda so that the list filled on the wizard's thread can still be
        ' read after RunMain returns.
        Dim messages As Collections.Generic.List(Of String) = Nothing
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                ' This must start before any step raises a box. Its timer ticks on the wizard's
                ' thread and closes each box, which would otherwise block the test.
                messages = AnswerMessageBoxes()
                NextFromAddress(form, False, mServer.Port)
                ' For this entry, "0000" leads to the default password step instead of the profile
                ' step.
                LogIn(form, "Martin Claire (1002)", "0000")
                Assert.Equal("fraStepDefaultPassword", ShownStep(form))
                form.txtNewPassword.Text = "1357"
                ' A mismatched pair raises the first of the two expected messages.
                form.txtConfirmPassword.Text = "1358"
                Click(form.cmdNavNext)
                form.txtNewPassword.Text = "abcd"
                ' A matching but non-numeric pair raises the second.
                form.txtConfirmPassword.Text = "abcd"
                Click(form.cmdNavNext)
                ' After both refusals the wizard is still on the same step.
                Assert.Equal("fraStepDefaultPassword", ShownStep(form))
                form.txtNewPassword.Text = "2468"
                form.txtConfirmPassword.Text = "2468"
                ' Unchecked so that the profile step's remember flag can be seen as False.
                form.chkRememberNewPassword.Checked = False
                Click(form.cmdNavNext)
                Assert.Equal("fraStepProfile", ShownStep(form))
                Assert.False(form.mvarbRememberPassword)
            End Sub))
        ' Exactly two messages, in the order raised, so the accepted pair 2468 raised none.
        Assert.Equal({"The new password and the confirmed password must be identical", "Password must be numerical"}, messages.ToArray())
        ' Data reads the file anew, so it shows what the server wrote when the password changed.
        Assert.Contains("<Password>2468</Password>", mServer.Data)
    End Sub

    <Fact>
    Public Sub ALockedAccountIsToldOnTheForm()
        Assert.True(RunMain(
            Sub()
                Dim form As frmWizard = frmWizard.DefInstance
                NextFromAddress(form, False, mServer.Port)
                ' Three wrong attempts in a row lock this account.
                For attempt As Integer = 1 To 3
                    LogIn(form, "Leroy Paul (1003)", "0000")
                Next
                Assert.StartsWith("Account locked", form.lbPhoneNumberMessage.Text)
                ' An entry not in the list is answered "Unknown user" and still leaves the wizard
                ' on the phone step.
                LogIn(form, "Nobody (9999)", "0000")
                Assert.Equal("Unknown user", form.lbPhoneNumberMessage.Text)
                Assert.Equal("fraStepPhoneNumber", ShownStep(form))
            End Sub))
    End Sub
End Class
