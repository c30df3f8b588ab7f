''' <summary>
''' 詳細設定: edits the drawing type, close flag, start row, start column, Z-to-0 flag and the list's
''' column widths held in Current.
''' </summary>
Friend Class AreaBundrySet
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Each control is set from Current. A type other than 0, 1 or 2 leaves all three option
    ''' buttons unchecked, and the close and Z-to-0 boxes are checked only when their value is
    ''' exactly 1.
    ''' </summary>
    Private Sub AreaBundrySet_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        optType0.Checked = (Current.nType = 0)
        optType1.Checked = (Current.nType = 1)
        optType2.Checked = (Current.nType = 2)
        chkClose.Checked = (Current.nClose = 1)
        txtStartGyo.Value = Current.nStartGyo
        txtStartRetsu.Value = Current.nStartRetsu
        chkZdata0.Checked = (Current.nZdata0 = 1)
        txtIndexKeta.Value = Current.nIndexKeta
        txtDataKeta.Value = Current.nDataKeta
    End Sub

    Private Sub OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        With Current
            ' The nested IIf tests type 2 first, then type 1, so if no option button is checked
            ' the type falls back to 0.
            .nType = IIf(optType2.Checked, 2, IIf(optType1.Checked, 1, 0))
            .nClose = IIf(chkClose.Checked, 1, 0)
            .nStartGyo = txtStartGyo.Value
            .nStartRetsu = txtStartRetsu.Value
            .nZdata0 = IIf(chkZdata0.Checked, 1, 0)
            .nIndexKeta = txtIndexKeta.Value
            .nDataKeta = txtDataKeta.Value
        End With
        ' Setting DialogResult closes the modal form and reports OK to whoever showed it.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
