''' <summary>
''' Shows the DHI analysis of the IES file named on the command line, with its text result and
''' its options dialog.
''' </summary>
Module Program
    <STAThread()>
    Sub Main(ByVal tArgs() As String)
        Application.EnableVisualStyles()

        Dim tCtrl As New ctrlDHI.ctrlDHI
        ' Initialize fills vSupportInputType and vCtrlName, so it must run before this check.
        tCtrl.Initialize()
        If Not tCtrl.vSupportInputType.Contains(TP_IN_OUT_Lib.enumInputFileType.Type.PhotometricWeb_C0) Then
            MessageBox.Show(tCtrl.vCtrlName & " does not take IES files.")
            Exit Sub
        End If

        ' tArgs(0) is the IES file's path, and vTPOutput must be set before DoCalculation reads
        ' it.
        tCtrl.vTPOutput = New TP_IN_OUT_Lib.cTPOutput(tArgs(0))
        tCtrl.DoCalculation()
        tCtrl.DoDisplayRefresh()

        Dim tText As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Lines = tCtrl.vText2Show.ToArray()}
        Dim tOptions As New Button With {.Text = "Options...", .Dock = DockStyle.Right}
        Dim tPanel As New Panel With {.Height = 100, .Dock = DockStyle.Bottom}
        ' The text box is added first, so the button docks to the right and the text box fills
        ' what is left.
        tPanel.Controls.AddRange(New Control() {tText, tOptions})

        AddHandler tOptions.Click, Sub()
                                       Dim tForm As ctrlVirtualCtrl_Candela.frmVirtualOptions = CType(Activator.CreateInstance(tCtrl.GetOptionsForm()), ctrlVirtualCtrl_Candela.frmVirtualOptions)
                                       ' On OK, Apply_btn has already copied the settings back,
                                       ' recalculated and redrawn, so only the text needs reading
                                       ' again.
                                       If tForm.ShowOptions(tCtrl) = DialogResult.OK Then tText.Lines = tCtrl.vText2Show.ToArray()
                                   End Sub

        Dim tMain As New Form With {.Text = tCtrl.vCtrlName}
        tMain.ClientSize = New Size(tCtrl.vMinimumSize.Width, tCtrl.vMinimumSize.Height + tPanel.Height)
        tMain.MinimumSize = tMain.Size
        tCtrl.Dock = DockStyle.Fill
        ' The control is added before the panel, so the panel docks to the bottom first and the
        ' control fills the rest.
        tMain.Controls.AddRange(New Control() {tCtrl, tPanel})

        Application.Run(tMain)
    End Sub
End Module
