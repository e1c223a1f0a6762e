<Collection("program")>
Public Class StartTests
    Private ReadOnly _program As ProgramUnderTest

    Public Sub New(program As ProgramUnderTest)
        _program = program
    End Sub

    <Fact>
    Public Sub MainWindowOpensWithItsStartPage()
        Assert.True(_program.Window.Visible)
        Assert.True(FixedDatas.LoadEnd)
        Assert.True(_program.Control(Of LinkLabel)("_startQuotationModeLinkLabel").Visible)
    End Sub

    <Fact>
    Public Sub CancellingTheNewProjectDialogLeavesNoProject()
        Dim shown As Boolean = False
        ProgramUnderTest.WhenShown(Of FileProperty)(Sub(dialog)
                                                        shown = True
                                                        dialog.DialogResult = DialogResult.Cancel
                                                    End Sub)
        Dim link = _program.Control(Of LinkLabel)("_startQuotationModeLinkLabel")
        ProgramUnderTest.Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Assert.True(shown)
        Assert.Null(_program.Window.ActiveDocument)
    End Sub

    Private Class StartStopped
        Inherits Exception
    End Class

    ''' <summary>Runs action once on the first visible open form that matches, from the Idle of the loop showing it.</summary>
    Private Shared Sub OnIdle(match As Func(Of Form, Boolean), action As Action(Of Form))
        Dim handler As EventHandler = Nothing
        handler = Sub(sender, e)
                      Dim form As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                      If form IsNot Nothing Then
                          RemoveHandler Application.Idle, handler
                          action(form)
                      End If
                  End Sub
        AddHandler Application.Idle, handler
    End Sub

    Private Shared Sub Press(form As Form, name As String)
        DirectCast(form.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

    Private Shared Function IsMessageBox(form As Form) As Boolean
        Return form.GetType().Name = "MessageBoxForm"
    End Function

    Private Shared Function MessageOf(form As Form) As String
        Return CStr(form.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(form))
    End Function

    ''' <summary>
    ''' An unregistered user starts the program: the agreement, then the registration, which the
    ''' licence server refuses; back to the agreement, No, and the program says why it ends. The
    ''' start is stopped at that last message, before it ends the process.
    ''' </summary>
    <Fact>
    Public Sub UnregisteredUserIsRefusedAndTheStartEnds()
        Dim refusal As String = Nothing
        Dim last As String = Nothing
        OnIdle(Function(f) TypeOf f Is UserRegistrationScalable,
               Sub(agreement)
                   OnIdle(Function(f) TypeOf f Is UserRegistration,
                          Sub(registration)
                              For Each entry In {"_firstNameTextBox", "_lastNameTextBox", "_companyTextBox", "_mailTextBox"}
                                  registration.Controls.Find(entry, True)(0).Text = "x@y.z"
                              Next
                              OnIdle(AddressOf IsMessageBox,
                                     Sub(box)
                                         refusal = MessageOf(box)
                                         OnIdle(Function(f) TypeOf f Is UserRegistrationScalable,
                                                Sub(again)
                                                    OnIdle(AddressOf IsMessageBox,
                                                           Sub(ending)
                                                               last = MessageOf(ending)
                                                               ending.Dispose()
                                                               Throw New StartStopped()
                                                           End Sub)
                                                    Press(again, "cancel_Button")
                                                End Sub)
                                         box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                                         Press(registration, "_previousButton")
                                     End Sub)
                              Press(registration, "_registButton")
                          End Sub)
                   Press(agreement, "ok_Button")
               End Sub)

        Dim start As New Root(New String() {})
        Dim stopped = Assert.Throws(Of Reflection.TargetInvocationException)(
            Sub() GetType(Root).GetMethod("Run", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(start, Nothing))
        ' Stopping in the message box's loop leaves the windows it disabled for its modality.
        For Each form As Form In Application.OpenForms
            form.Enabled = True
        Next
        Assert.IsType(Of StartStopped)(stopped.InnerException)
        Assert.False(Root.LicenseManager.IsRegist)
        Assert.NotEmpty(refusal)
        Assert.EndsWith("(Code:002)", last)
        Assert.Null(start.MainWindow)
    End Sub
End Class
