''' <summary>
''' Base of the options dialogs. The dialog edits vHelperCtrl, a control of the analysed
''' control's type, which takes that control's settings when the dialog opens and hands them
''' back on Apply.
''' </summary>
Public MustInherit Class frmVirtualOptions
    Inherits Form

    Protected mbtnHelper As New Button
    Protected vHelperCtrl As ctrlVirtualCtrl_Candela
    Protected vHelperCtrlVisible As Boolean = False
    ''' <summary>
    ''' False while SyncCtrl2UI fills the dialog on opening.
    ''' </summary>
    Protected vInitialized As Boolean = False

    Private mCtrl As ctrlVirtualCtrl_Candela

    Protected MustOverride Sub Initiate()
    Protected MustOverride Sub OpenHelper()
    Protected MustOverride Sub CloseHelper()
    Protected MustOverride Sub SyncCtrl2UI()
    Protected MustOverride Sub SyncUI2Ctrl()

    Public Function ShowOptions(ByVal tCtrl As ctrlVirtualCtrl_Candela) As DialogResult
        Me.mCtrl = tCtrl
        Me.Initiate()
        CopySettings(tCtrl, Me.vHelperCtrl)

        Me.vInitialized = False
        Me.SyncCtrl2UI()
        Me.vInitialized = True

        Return Me.ShowDialog()
    End Function

    Protected Sub Apply_btn()
        CopySettings(Me.vHelperCtrl, Me.mCtrl)
        Me.mCtrl.DoCalculation()
        Me.mCtrl.DoDisplayRefresh()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Protected Sub Cancel_btn()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A control's settings are the public read/write properties that its own class declares.
    ''' </summary>
    Private Shared Sub CopySettings(ByVal tFrom As ctrlVirtualCtrl_Candela, ByVal tTo As ctrlVirtualCtrl_Candela)
        For Each tProperty As Reflection.PropertyInfo In tFrom.GetType.GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly)
            If tProperty.CanRead AndAlso tProperty.CanWrite Then tProperty.SetValue(tTo, tProperty.GetValue(tFrom, Nothing), Nothing)
        Next
    End Sub
End Class
