''' <summary>
''' A dialog that edits the settings of a ctrlDHI helper: a projected-lux flag, a symmetry type, a
''' target ratio, a list of target lux values, and vertical and horizontal widths in meters.
''' SyncCtrl2UI copies the helper's properties into the controls, and SyncUI2Ctrl writes them back
''' and then refreshes the helper if it is visible. The list view always holds sorted, de-duplicated
''' numbers, and the helper stores them as one comma-joined string. Add, Modify and Delete each
''' rebuild the whole list through SetTargetValueListView and then push it to the helper.
''' SyncUI2Ctrl does nothing while vInitialized is False.
''' </summary>
Public Class frmOptions_DHI

    Public Sub New()
        MyBase.New()

        Call InitializeComponent()

        ' The combo items come from GetNames. SyncCtrl2UI selects an item by GetName_String, and
        ' SyncUI2Ctrl maps it back with GetSymmetryType, so these names must stay consistent.
        Me.cbSymmetry.Items.AddRange(ctrlVirtualCtrl_Candela.enumSymmetryType.GetNames())

        ' A single column, 25 pixels narrower than the client area.
        Me.lvTargetLux.Columns.Add("Value", Me.lvTargetLux.ClientSize.Width - 25, HorizontalAlignment.Left)


        ' Bounds 0 to 1 for the target ratio, reported with the message below.
        Me.tbTargetRatio.mMinValue = 0
        Me.tbTargetRatio.mMaxValue = 1
        Me.tbTargetRatio.mErrMsg = "The value range of Target Ratio should be from 0 to 1."

        Me.tbTargetRatio.dAction = AddressOf Me.SyncUI2Ctrl


        Me.tbHeight.mErrMsg = "Map Height should be an postive integer value."
        Me.tbHeight.dAction = AddressOf Me.SyncUI2Ctrl

        Me.tbWidth.mErrMsg = "Map Width should be an postive integer value."
        Me.tbWidth.dAction = AddressOf Me.SyncUI2Ctrl

        Me.tbLuxValue.mErrMsg = "The Lux value should be postive."
        Me.tbLuxValue.dAction = AddressOf Me.SyncUI2Ctrl
    End Sub

    ''' <summary>
    ''' Reads vHelperCtrlVisible for the helper button before a new ctrlDHI is assigned as the
    ''' helper.
    ''' </summary>
    Protected Overrides Sub Initiate()
        mbtnHelper.Visible = Me.vHelperCtrlVisible

        Me.vHelperCtrl = New ctrlDHI
    End Sub

    Protected Overrides Sub OpenHelper()
    End Sub

    Protected Overrides Sub CloseHelper()
    End Sub

    Protected Overrides Sub SyncCtrl2UI()
        Dim tHelperCtrl As ctrlDHI = CType(Me.vHelperCtrl, ctrlDHI)

        Try
            ' An exception on any assignment below skips the rest, and the Catch swallows it, so
            ' later controls keep their old text.
            Me.ckProjectedLux.Checked = tHelperCtrl._pIsProjectedLux
            Me.cbSymmetry.SelectedItem = ctrlVirtualCtrl_Candela.enumSymmetryType.GetName_String(tHelperCtrl._pSymmetryType)

            Me.tbTargetRatio.Text = Util.Convert._CStr(tHelperCtrl._pTargetRatio)

            Me.SetTargetValueListView(tHelperCtrl._pTargetLux)

            ' The Height box shows _pWidth_V_meter and the Width box shows _pWidth_H_meter.
            ' SyncUI2Ctrl uses the same pairing in reverse.
            Me.tbHeight.Text = Util.Convert._CStr(tHelperCtrl._pWidth_V_meter)
            Me.tbWidth.Text = Util.Convert._CStr(tHelperCtrl._pWidth_H_meter)
        Catch ex As Exception

        End Try
    End Sub

    Protected Overrides Sub SyncUI2Ctrl()
        If Me.vInitialized = False Then Exit Sub

        Dim tHelperCtrl As ctrlDHI = CType(Me.vHelperCtrl, ctrlDHI)


        tHelperCtrl._pIsProjectedLux = Me.ckProjectedLux.Checked
        tHelperCtrl._pSymmetryType = ctrlVirtualCtrl_Candela.enumSymmetryType.GetSymmetryType(Me.cbSymmetry.SelectedItem)



        tHelperCtrl._pTargetRatio = Util.Convert._CDbl(Me.tbTargetRatio.Text)
        tHelperCtrl._pTargetLux = Me.GetTargetValue


        tHelperCtrl._pWidth_V_meter = Util.Convert._CDbl(Me.tbHeight.Text)
        tHelperCtrl._pWidth_H_meter = Util.Convert._CDbl(Me.tbWidth.Text)

        ' The display is redrawn only when the helper is visible; the values are written either
        ' way.
        If Me.vHelperCtrlVisible Then Me.vHelperCtrl.DoDisplayRefresh()
    End Sub

    ''' <summary>
    ''' Items are already unique, because SetTargetValueListView drops repeats.
    ''' </summary>
    Private Function GetTargetValueList() As List(Of Double)
        Dim ResultList As New List(Of Double)

        For Each i As ListViewItem In Me.lvTargetLux.Items
            ResultList.Add(Util.Convert._CDbl(i.Text))
        Next
        ResultList.Sort()

        Return ResultList
    End Function

    ''' <summary>
    ''' Example: items "5", "1", "3" give "1,3,5". An empty list gives "".
    ''' </summary>
    Private Function GetTargetValue() As String
        If Me.lvTargetLux.Items.Count = 0 Then Return ""

        Dim ResultStr As String = ""
        Dim pList As New List(Of Double)

        For Each i As ListViewItem In Me.lvTargetLux.Items
            pList.Add(Util.Convert._CDbl(i.Text))
        Next
        pList.Sort()

        For k As Integer = 0 To pList.Count - 1
            ResultStr &= Util.Convert._CStr(pList.Item(k))
            If k < pList.Count - 1 Then ResultStr &= ","

        Next

        Return ResultStr
    End Function

    Private Sub SetTargetValueListView(ByVal tString As String)
        Dim strs As String() = tString.Split(",")
        ' Splitting "" yields one empty element. Replacing it with an empty array keeps an empty
        ' string from becoming an entry.
        If tString = "" Then strs = New String() {}

        Dim tList As List(Of Double) = New List(Of Double)
        For i As Integer = 0 To UBound(strs)
            tList.Add(Util.Convert._CDbl(strs(i)))
        Next

        Me.SetTargetValueListView(tList)
    End Sub

    Private Sub SetTargetValueListView(ByVal tValueList As List(Of Double))
        If tValueList.Count = 0 Then
            Me.lvTargetLux.Items.Clear()
            Exit Sub
        End If

        ' Sorts the caller's list in place. Sorting makes equal values adjacent, so comparing each
        ' value with the previous one is enough to drop repeats. Example: [3, 1, 3] shows 1 and 3.
        tValueList.Sort()

        Dim oldValue As Double = -1
        Me.lvTargetLux.Items.Clear()

        For i As Integer = 0 To tValueList.Count - 1
            If oldValue = tValueList(i) Then Continue For

            Dim pItem As New ListViewItem

            pItem.Text = Util.Convert._CStr(tValueList(i))
            Me.lvTargetLux.Items.Add(pItem)

            oldValue = tValueList(i)
        Next
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Apply_btn()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Cancel_btn()
    End Sub

    ''' <summary>
    ''' Each checkbox or combo change is pushed to the helper at once.
    ''' </summary>
    Private Sub ckProjectedLux_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckProjectedLux.CheckedChanged
        Me.SyncUI2Ctrl()
    End Sub

    Private Sub cbSymmetry_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSymmetry.SelectedIndexChanged
        Me.SyncUI2Ctrl()
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new value is appended and the list rebuilt. Re-adding a value that is already listed
        ' leaves the list unchanged.
        Dim tList As List(Of Double) = Me.GetTargetValueList

        tList.Add(Util.Convert._CDbl(Me.tbLuxValue.Text))

        Me.SetTargetValueListView(tList)
        Me.SyncUI2Ctrl()
    End Sub

    Private Sub btnModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        If Me.lvTargetLux.SelectedItems.Count <> 1 Then Exit Sub

        Dim tList As List(Of Double) = Me.GetTargetValueList
        If tList.Count < 1 Then Exit Sub

        Dim tList2 As New List(Of Double)
        For k As Integer = 0 To tList.Count - 1
            ' Drops every entry equal to the selected value, then appends the edited one. Example:
            ' with 1, 3, 5, selecting 3 and entering 4 gives 1, 4, 5.
            If tList.Item(k) <> Util.Convert._CDbl(Me.lvTargetLux.SelectedItems.Item(0).Text) Then tList2.Add(tList.Item(k))
        Next
        tList2.Add(Util.Convert._CDbl(Me.tbLuxValue.Text))

        Me.SetTargetValueListView(tList2)
        Me.SyncUI2Ctrl()

    End Sub

    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click
        If Me.lvTargetLux.SelectedItems.Count <> 1 Then Exit Sub

        Dim tList As List(Of Double) = Me.GetTargetValueList
        If tList.Count < 1 Then Exit Sub

        Dim tList2 As New List(Of Double)
        For k As Integer = 0 To tList.Count - 1
            ' Same filter as Modify, but nothing is appended, so the selected value is removed.
            If tList.Item(k) <> Util.Convert._CDbl(Me.lvTargetLux.SelectedItems.Item(0).Text) Then tList2.Add(tList.Item(k))
        Next

        Me.SetTargetValueListView(tList2)
        Me.SyncUI2Ctrl()


    End Sub

    Private Sub lvTargetLux_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvTargetLux.SelectedIndexChanged
        ' Copies a single selection into tbLuxValue, so Modify starts from the current value.
        If Me.lvTargetLux.SelectedItems.Count <> 1 Then Exit Sub

        Me.tbLuxValue.Text = Me.lvTargetLux.SelectedItems.Item(0).Text
    End Sub

    ''' <summary>
    ''' No load-time work; all setup happens in the constructor and Initiate.
    ''' </summary>
    Private Sub frmOptions_DHI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
