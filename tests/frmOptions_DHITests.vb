Imports ctrlVirtualCtrl_Candela

''' <summary>
''' The options dialog opened on a ctrlDHI as the start opens it, with tAct working it once it
''' is shown; tAct ends by clicking Apply or Cancel.
''' </summary>
Public Class frmOptions_DHITests
    Private Shared Function RunOptions(ByVal tCtrl As ctrlDHI.ctrlDHI, ByVal tAct As Action(Of Form)) As DialogResult
        ' The dialog type is the one the control names, built through its parameterless
        ' constructor and cast, so a type that is not a frmVirtualOptions fails here with an
        ' invalid cast.
        Dim tForm As frmVirtualOptions = CType(Activator.CreateInstance(tCtrl.GetOptionsForm()), frmVirtualOptions)
        Dim tError As Exception = Nothing
        ' tAct runs from Shown, while ShowOptions is still showing the form, so its clicks and
        ' focus changes act on a live dialog; a failure is stored and the form closed so that
        ' ShowOptions can return instead of leaving the test waiting on an open dialog.
        AddHandler tForm.Shown, Sub()
                                    Try
                                        tAct(tForm)
                                    Catch ex As Exception
                                        tError = ex
                                        tForm.Close()
                                    End Try
                                End Sub

        Dim tResult As DialogResult = tForm.ShowOptions(tCtrl)
        ' The stored failure is rethrown with its original stack trace, so an Assert inside tAct
        ' fails the test as if it had been raised directly.
        If tError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(tError).Throw()
        Return tResult
    End Function

    Private Shared Function Find(Of T As Control)(ByVal tForm As Form, ByVal tName As String) As T
        ' Controls are searched at any depth; when no control has the name, indexing the empty
        ' result throws and the test fails.
        Return CType(tForm.Controls.Find(tName, True)(0), T)
    End Function

    Private Shared Function ListedLux(ByVal tForm As Form) As String()
        ' Rows are read in displayed order, so the tests below check the dialog's sort as well as
        ' its contents.
        Return Find(Of ListView)(tForm, "lvTargetLux").Items.Cast(Of ListViewItem)().Select(Function(tItem) tItem.Text).ToArray()
    End Function

    ''' <summary>
    ''' Puts the text in the box as a user would: enters it, types, and leaves for tNext.
    ''' </summary>
    Private Shared Sub TypeInto(ByVal tForm As Form, ByVal tName As String, ByVal tText As String, ByVal tNext As String)
        ' The box must have focus first, so that moving focus to tNext raises its leave and
        ' validation handling; setting Text alone would skip the checks the dialog runs there.
        Find(Of TextBox)(tForm, tName).Focus()
        Find(Of TextBox)(tForm, tName).Text = tText
        Find(Of Control)(tForm, tNext).Focus()
    End Sub

    <Fact>
    Public Sub OpensWithTheControlsSettingsAndCancelLeavesTheControlAsItWas()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}), Sub(c)
                                                                          c._pIsProjectedLux = False
                                                                          c._pSymmetryType = enumSymmetryType.Type.S_C180
                                                                          c._pTargetRatio = 0.4
                                                                          c._pTargetLux = "20,5"
                                                                          c._pWidth_H_meter = 8
                                                                      End Sub)
        ' The angle is kept so that the last check can show Cancel started no recalculation.
        Dim tAngle As Double = tCtrl._pResult_ThetaDeg_0

        Dim tResult As DialogResult = RunOptions(tCtrl, Sub(tForm)
                                                            Assert.False(Find(Of CheckBox)(tForm, "ckProjectedLux").Checked)
                                                            Assert.Equal("S_C180", Find(Of ComboBox)(tForm, "cbSymmetry").SelectedItem)
                                                            Assert.Equal("0.4", Find(Of TextBox)(tForm, "tbTargetRatio").Text)
                                                            ' The stored "20,5" comes back sorted ascending as
                                                            ' separate rows.
                                                            Assert.Equal({"5", "20"}, ListedLux(tForm))
                                                            ' Height is never set in the setup, so "3" is the
                                                            ' value the fixture gives.
                                                            Assert.Equal("3", Find(Of TextBox)(tForm, "tbHeight").Text)
                                                            Assert.Equal("8", Find(Of TextBox)(tForm, "tbWidth").Text)

                                                            Find(Of CheckBox)(tForm, "ckProjectedLux").Checked = True
                                                            ' Both edits are made before Cancel, so the checks
                                                            ' after the dialog closes show that neither reached
                                                            ' the control.
                                                            TypeInto(tForm, "tbTargetRatio", "0.2", "tbWidth")
                                                            Find(Of Button)(tForm, "btnCancel").PerformClick()
                                                        End Sub)

        Assert.Equal(DialogResult.Cancel, tResult)
        Assert.False(tCtrl._pIsProjectedLux)
        Assert.Equal(0.4, tCtrl._pTargetRatio)
        Assert.Equal(tAngle, tCtrl._pResult_ThetaDeg_0)
    End Sub

    <Fact>
    Public Sub TargetLuxListAddsOnceInOrderAndModifiesAndDeletesTheSelectedRow()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}), Sub(c) c._pTargetLux = "50")
        RunOptions(tCtrl, Sub(tForm)
                              ' 300 is added twice, so the expected list also proves a duplicate
                              ' is dropped and that values are ordered by number, not by entry
                              ' order.
                              For Each tLux As String In {"300", "100", "300"}
                                  Find(Of TextBox)(tForm, "tbLuxValue").Text = tLux
                                  Find(Of Button)(tForm, "btnAdd").PerformClick()
                              Next
                              Assert.Equal({"50", "100", "300"}, ListedLux(tForm))

                              ' Selecting a row copies its value into tbLuxValue. Modify then
                              ' replaces 100 with 400 and sorts the list again, giving 50, 300,
                              ' 400.
                              Find(Of ListView)(tForm, "lvTargetLux").Items(1).Selected = True
                              Assert.Equal("100", Find(Of TextBox)(tForm, "tbLuxValue").Text)
                              Find(Of TextBox)(tForm, "tbLuxValue").Text = "400"
                              Find(Of Button)(tForm, "btnModify").PerformClick()
                              Assert.Equal({"50", "300", "400"}, ListedLux(tForm))

                              Find(Of ListView)(tForm, "lvTargetLux").Items(0).Selected = True
                              Find(Of Button)(tForm, "btnDel").PerformClick()
                              Assert.Equal({"300", "400"}, ListedLux(tForm))

                              ' Deleting the last rows leaves no target lux, which Apply hands on and the
                              ' dialog shows again as an empty list.
                              For Each tRow As String In {"300", "400"}
                                  ' Deleting row 0 twice empties the list whatever order is left.
                                  Find(Of ListView)(tForm, "lvTargetLux").Items(0).Selected = True
                                  Find(Of Button)(tForm, "btnDel").PerformClick()
                              Next
                              ' Apply also closes the dialog, which ends this RunOptions call.
                              Find(Of Button)(tForm, "btnApply").PerformClick()
                          End Sub)

        ' An empty list is stored as an empty string, and the second opening shows that this
        ' round-trips to no rows.
        Assert.Equal("", tCtrl._pTargetLux)
        RunOptions(tCtrl, Sub(tForm)
                              Assert.Empty(ListedLux(tForm))
                              Assert.Equal("3", Find(Of TextBox)(tForm, "tbHeight").Text)
                              Find(Of Button)(tForm, "btnCancel").PerformClick()
                          End Sub)
    End Sub

    <Fact>
    Public Sub ApplyHandsTheSettingsToTheControlAndRecalculates()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}))

        Dim tResult As DialogResult = RunOptions(tCtrl, Sub(tForm)
                                                            ' The combo items are the symmetry names as text, so
                                                            ' selecting "S_Ax0" must map to the enum value
                                                            ' checked after Apply.
                                                            Find(Of ComboBox)(tForm, "cbSymmetry").SelectedItem = "S_Ax0"
                                                            Find(Of TextBox)(tForm, "tbLuxValue").Text = "25"
                                                            Find(Of Button)(tForm, "btnAdd").PerformClick()
                                                            ' Width is typed and then left for tLuxValue, so its
                                                            ' validation also runs before Apply.
                                                            TypeInto(tForm, "tbTargetRatio", "0.3", "tbWidth")
                                                            TypeInto(tForm, "tbWidth", "8", "tbLuxValue")
                                                            Find(Of Button)(tForm, "btnApply").PerformClick()
                                                        End Sub)

        Assert.Equal(DialogResult.OK, tResult)
        Assert.Equal(enumSymmetryType.Type.S_Ax0, tCtrl._pSymmetryType)
        Assert.Equal(0.3, tCtrl._pTargetRatio)
        Assert.Equal(8, tCtrl._pWidth_H_meter)
        ' Only 25 is added, so the expected string implies the control started with 1, 10, 50, 100
        ' and 200, with 25 placed in numeric order.
        Assert.Equal("1,10,25,50,100,200", tCtrl._pTargetLux)
        Dim tDeg As Double = HalfAngleDeg(1, 0.3)
        ' The result is compared to HalfAngleDeg(1, 0.3) within 0.2 degrees rather than exactly.
        Assert.InRange(tCtrl._pResult_ThetaDeg_0, tDeg - 0.2, tDeg + 0.2)
        ' The shown text must carry the same angle with two decimals in invariant format, so the
        ' label is refreshed together with the result.
        Assert.StartsWith("Φ(0°) = " & tCtrl._pResult_ThetaDeg_0.ToString("0.00", Globalization.CultureInfo.InvariantCulture), tCtrl.vText2Show(2))
    End Sub

    ''' <summary>
    ''' Each refusal shows a message, which a timer closes here as a user would.
    ''' </summary>
    <Fact>
    Public Sub BoxesRefuseAnOutOfRangeRatioAndANegativeHeightAndKeepTheOldValue()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}))
        Dim tMessages As Integer = 0

        RunOptions(tCtrl, Sub(tForm)
                              ' A Windows Forms timer ticks on the UI thread, and the message
                              ' box's modal loop keeps processing it, so the timer can close the
                              ' message while TypeInto is blocked waiting on it.
                              Dim tTimer As New Timer With {.Interval = 200}
                              AddHandler tTimer.Tick, Sub()
                                                          ' Every open form except the options dialog is taken
                                                          ' to be a refusal message; each one closed is
                                                          ' counted once.
                                                          For Each tOpen As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot tForm).ToList()
                                                              tMessages += 1
                                                              tOpen.Close()
                                                          Next
                                                      End Sub
                              tTimer.Start()
                              ' A ratio of 1 is refused, and the box goes back to the fixture's
                              ' 0.5.
                              TypeInto(tForm, "tbTargetRatio", "1", "tbHeight")
                              Assert.Equal("0.5", Find(Of TextBox)(tForm, "tbTargetRatio").Text)
                              ' tbHeight feeds _pWidth_V_meter, as the last check shows, and -2 is
                              ' refused, restoring 3.
                              TypeInto(tForm, "tbHeight", "-2", "tbWidth")
                              Assert.Equal("3", Find(Of TextBox)(tForm, "tbHeight").Text)
                              ' The timer is stopped before Apply, so nothing opened after this
                              ' point is counted or closed.
                              tTimer.Stop()
                              Find(Of Button)(tForm, "btnApply").PerformClick()
                          End Sub)

        ' Exactly two messages mean one per refused value, with none shown on Apply.
        Assert.Equal(2, tMessages)
        Assert.Equal(0.5, tCtrl._pTargetRatio)
        Assert.Equal(3, tCtrl._pWidth_V_meter)
    End Sub
End Class
