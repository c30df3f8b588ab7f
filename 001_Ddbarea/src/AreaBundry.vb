' Implements a GrxCAD dialog that reads boundary points from a CSV file, lists them, and draws
' them into model space as separate lines, a lightweight polyline or a 3D polyline. Loading the
' form, choosing or typing a file, and confirming the settings dialog all call
' AreaBundry_GetBundryDatList and then AreaBundry_AddListBundryDat. These fill ptBundryDat and
' ptBundryNum, which the check and draw routines read later. Parsing and drawing options come from
' the shared Current settings record. OK checks the input, saves the settings and then runs
' AreaBundry_Draw_Main, which saves system variables before drawing and restores them afterwards.
Imports Gd = GrxCAD.DatabaseServices
Imports G3 = GrxCAD.Geometry

Friend Class AreaBundry
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while InitializeComponent runs in New, so cmbDatFname_TextChanged ignores the text
    ''' changes made during designer setup.
    ''' </summary>
    Private IsInitializing As Boolean
    '境界ﾃﾞｰﾀ格納配列
    Dim ptBundryDat() As Pt_Type
    '境界ﾃﾞｰﾀ数(配列数)
    Dim ptBundryNum As Integer

    '作図初期設定パラメータ
    Private gsOsnapcoord As String
    ''' <summary>
    ''' gsPlinetype and gsOsnapcoord are saved by AreaBundry_Draw_init and written back by
    ''' AreaBundry_Draw_term, so that call order must be kept.
    ''' </summary>
    Private gsPlinetype As String

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        IsInitializing = True
        InitializeComponent()
        IsInitializing = False
    End Sub

    ''' <summary>
    ''' Cancel only ends the command through D_CommandEnd. Nothing is saved or drawn.
    ''' </summary>
    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel.Click
        Call D_CommandEnd(Me)
    End Sub

    Private Sub cmbDatFname_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDatFname.TextChanged
        Dim sDatFname As String
        If IsInitializing Then Exit Sub

        sDatFname = Trim(cmbDatFname.Text)
        ' The list is reloaded only when D_FileExists returns -1. Text that does not name an
        ' existing file leaves the current point list and Current.sDatFName as they are.
        If D_FileExists(sDatFname) = -1 Then
            cmbDatFname.Text = Trim(sDatFname)
            Current.sDatFName = sDatFname
            Call AreaBundry_GetBundryDatList()
            Call AreaBundry_AddListBundryDat()
        End If
    End Sub

    Private Sub cmdRefDatfile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRefDatfile.Click
        Dim sDatFName, spath, sFname As String
        Dim RetStr(3) As String

        On Error GoTo ErrorHandler

        sFname = Trim(cmbDatFname.Text)
        If sFname <> "" Then
            ' GetSpritPathName fills four parts. Parts 0 and 1 are joined as the dialog's start
            ' folder, and parts 2 and 3 as the proposed file name.
            Call GetSpritPathName(sFname, RetStr)
            spath = RetStr(0) & RetStr(1)
            sDatFName = RetStr(2) & RetStr(3)
        Else
            ' With an empty combo, the browse dialog opens in the saved data folder with no file
            ' name.
            spath = Current.sDatFPath
            sDatFName = ""
        End If

        CommonDialog1.Title = "境界作成ﾃﾞｰﾀﾌｧｲﾙ(CSV)の選択"
        CommonDialog1.DefaultExt = "CSV"
        CommonDialog1.FileName = sDatFName
        CommonDialog1.InitialDirectory = spath
        CommonDialog1.Filter = "境界ﾃﾞｰﾀ(*.csv)|*.csv"
        If CommonDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        sDatFName = CommonDialog1.FileName

        If (sDatFName <> "") Then
            sDatFName = CommonDialog1.FileName
            ' The extension check ignores case, so ".csv" and ".CSV" are both accepted. Any other
            ' file is rejected and the combo is left unchanged.
            If (UCase(System.IO.Path.GetExtension(sDatFName)) <> ".CSV") Then
                Call MiscReportUser("境界作成用のﾃﾞｰﾀﾌｧｲﾙ(CSVﾌｧｲﾙ)ではありません。", "エラー", vbOKOnly)
            Else
                cmbDatFname.Text = Trim(sDatFName)
                Current.sDatFName = sDatFName
                Call AreaBundry_GetBundryDatList()
                Call AreaBundry_AddListBundryDat()
            End If
        End If

        Exit Sub
' Any runtime error in this handler ends it silently, with no message.
ErrorHandler:
    End Sub

    Private Sub cmdSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetting.Click
        Dim fSetting As AreaBundrySet
        Dim fSettingResult As System.Windows.Forms.DialogResult
        Dim AD_bak As AD_Type

        On Error GoTo ErrorHandler

        ' Current is captured before the settings dialog, which may change it, so that Cancel can
        ' undo those edits.
        AD_bak = Current

        fSetting = New AreaBundrySet()
        ' The dialog is shown through the CAD application's modal helper rather than
        ' Form.ShowDialog.
        fSettingResult = GrxCAD.ApplicationServices.Application.ShowModalDialog(fSetting)
        ' After OK, the file is read again because the new settings may change the start row, the
        ' column or the Z handling.
        If fSettingResult = System.Windows.Forms.DialogResult.OK Then

            ' 境界ﾃﾞｰﾀの再取得
            Call AreaBundry_GetBundryDatList()

            'リストボックスに表示
            Call AreaBundry_AddListBundryDat()

        Else
            ' On any result other than OK, Current is set back to the value taken before the
            ' dialog opened.
            Current = AD_bak
        End If
        fSetting.Dispose()

        Exit Sub
ErrorHandler:
    End Sub


    Private Sub Help_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Help.Click
        ' The form is hidden while the help command runs and shown again afterwards.
        Me.Hide()
        Call D_Command("ddbareahlp ")
        Me.Show()
    End Sub

    Private Sub OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        Dim ret As Object
        Dim rslt As Boolean

        On Error GoTo ErrorHandler

        '入力チェック
        rslt = AreaBundry_Check()
        ' A failed check or a No answer returns with the form still open, so the user can correct
        ' the input.
        If (rslt = False) Then
            Exit Sub
        End If

        ret = MiscReportUser("現在の設定で境界線を作図してもよろしいですか？", "境界線作図", vbQuestion + vbYesNo + vbDefaultButton2)
        If (ret <> vbYes) Then
            Exit Sub
        End If

        ' The form is hidden before the settings are saved and drawing starts.
        Me.Hide()

        '入力設定の保存
        rslt = AreaBundry_Set()
        If rslt = True Then
            '作図実行
            Call AreaBundry_Draw_Main()
        End If

' Normal completion also falls through this label, so D_CommandEnd runs after drawing, after a
' failed save, and after an error.
ErrorHandler:
        Call D_CommandEnd(Me)
    End Sub

    ''' <summary>
    ''' 入力チェック
    ''' </summary>
    Private Function AreaBundry_Check() As Boolean
        ' The checks run in a fixed order: empty name, missing file, no points, then fewer than
        ' three points. Only the first failure is reported. The point count is whatever the last
        ' load produced.
        Dim sFileName As String

        On Error GoTo ErrorHandler

        sFileName = cmbDatFname.Text
        If sFileName = "" Then
            Call MiscReportUser("境界作成用のﾃﾞｰﾀﾌｧｲﾙが選択されていません。", "エラー", vbOKOnly)
            cmbDatFname.Focus()
            Return (False)
        ElseIf (D_FileExists(sFileName) = 0) Then
            Call MiscReportUser("境界線ﾃﾞｰﾀﾌｧｲﾙ " & sFileName & " が見つかりません。", "エラー", vbOKOnly)
            cmbDatFname.Focus()
            Return (False)
        ElseIf (ptBundryNum <= 0) Then
            Call MiscReportUser("境界作成用のﾃﾞｰﾀがありません。", "エラー", vbOKOnly)
            Return (False)
        ElseIf (3 > ptBundryNum) Then
            Call MiscReportUser("境界作成用のﾃﾞｰﾀが少なすぎます。最低3ﾃﾞｰﾀ必要です。", "エラー", vbOKOnly)
            Return (False)
        End If

        Return (True)

        Exit Function
ErrorHandler:
        Return (False)
    End Function

    ''' <summary>
    ''' オプションの書き込み
    ''' </summary>
    Private Function AreaBundry_Set() As Boolean
        ' Returns True only when D_AreaBundryTmpSave succeeds after the file name and layer are
        ' written into Current.
        Dim nRtn As Boolean

        On Error GoTo ErrorHandler

        '面積計算データの保存
        With Current
            .sDatFName = Trim(cmbDatFname.Text)
            ' When no layer is selected, Items(-1) raises an error, and the handler returns False.
            .sLayer = nLayer.Items(nLayer.SelectedIndex).ToString
            nRtn = D_AreaBundryTmpSave(Current)
        End With
        If nRtn = False Then
            Call MiscReportUser("ﾃﾞｰﾀの書き出しに失敗しました。", "エラー", vbOKOnly)
            Return (False)
        End If


        Return (True)

        Exit Function
ErrorHandler:
        Return (False)
    End Function

    ''' <summary>
    ''' Runs on form Load. It fills the layer combo with the saved layer, then loads and lists the
    ''' saved CSV file if it exists.
    ''' </summary>
    Private Sub UserForm_Initialize(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim sFileCsv As String
        Dim lRtn As Boolean

        On Error GoTo ErrorHandler

        'レイヤーコンボの組み込み
        nLayer.Items.Clear()
        Call D_LayerComboSet(nLayer, Current.sLayer)

        '入力ファイルの組み込み
        '境界CSVﾃﾞｰﾀをリストボックスに取得する
        sFileCsv = Trim(Current.sDatFName)
        sFileCsv = RTrim(sFileCsv)
        ' With no saved file name, the combo is cleared and no points are loaded.
        If (sFileCsv = "") Then
            cmbDatFname.Text = ""
            Exit Sub
        ElseIf Dir(sFileCsv) <> "" Then
            cmbDatFname.Text = Trim(sFileCsv)

            '境界ﾃﾞｰﾀリストの更新
            lRtn = AreaBundry_GetBundryDatList(sFileCsv)
            If lRtn = True Then
                ' Files with fewer than three parsed rows trigger a warning instead of a listing,
                ' and the list box keeps its designer contents.
                If (3 <= ptBundryNum) Then
                    'リストボックスに表示
                    Call AreaBundry_AddListBundryDat()
                Else
                    Call MiscReportUser("境界作成用のﾃﾞｰﾀﾌｧｲﾙが少なすぎます。最低3ﾃﾞｰﾀ必要です。", "エラー", vbOKOnly)
                End If
            End If

        Else
            Call MiscReportUser("境界線ﾃﾞｰﾀﾌｧｲﾙ " & sFileCsv & " が見つかりません。", "エラー", vbOKOnly)
        End If

        Exit Sub
ErrorHandler:
    End Sub

    ''' <summary>
    ''' 境界ﾃﾞｰﾀをリストの取得
    '''  (CSV ﾌｧｲﾙから読込)
    ''' </summary>
    ''' <param name="sFile">取得ﾌｧｲﾙ(省略可)</param>
    ''' <returns>取得に成功した場合True</returns>
    Private Function AreaBundry_GetBundryDatList(Optional ByRef sFile As String = Nothing) As Boolean
        ' Reads the file line by line, resetting ptBundryNum to 0 and adding one point per line
        ' that AreaBundry_GetBundryDat accepts. Returns True when the whole file was read.
        Dim sLine As String
        Dim nStartRow As Short
        Dim nFile As Short
        Dim retpt As Pt_Type
        Dim rslt As Boolean

        On Error GoTo ErrorHandler

        rslt = False
        ptBundryNum = 0
        ' When no path is passed, Current.sDatFName is used. Because sFile is ByRef, a caller's
        ' variable would receive that path.
        If IsNothing(sFile) Then
            sFile = Trim(Current.sDatFName)
        End If

        If D_FileExists(sFile) = -1 Then
            ' Current.nStartGyo is a 1-based start row. A value of 0 or less means no lines are
            ' skipped.
            nStartRow = Current.nStartGyo

            nFile = FreeFile()
            FileOpen(nFile, sFile, OpenMode.Input)

            Do While Not EOF(nFile)
                '開始行までの読み飛ばし
                If nStartRow > 0 Then
                    Do While nStartRow <> 1
                        sLine = LineInput(nFile)
                        nStartRow = nStartRow - 1
                    Loop
                End If


                ' If the skip reaches end of file, LineInput raises an error, and the handler
                ' closes the file and returns False.
                sLine = LineInput(nFile)

                ' Lines without a comma, or with a start column above 18, are dropped without
                ' being counted.
                If AreaBundry_GetBundryDat(sLine, retpt) = True Then
                    '配列の再定義
                    ptBundryNum = ptBundryNum + 1
                    ' The array grows by one element per accepted point, so its upper bound stays
                    ' ptBundryNum - 1.
                    ReDim Preserve ptBundryDat(ptBundryNum - 1)
                    '値の設定
                    ptBundryDat(ptBundryNum - 1) = retpt
                End If
            Loop
            FileClose(nFile)

            rslt = True
        Else
            'ﾌｧｲﾙが無い場合
            '配列の再定義
            ReDim Preserve ptBundryDat(0)
            ' For a missing file, the array is reduced to a single element and the count to 0, so
            ' the check and draw guards reject drawing.
            ptBundryNum = 0
            Return (rslt)
        End If
        Return (rslt)
        Exit Function
ErrorHandler:
        ' On a read error, the file is closed and False is returned. Points read before the error
        ' stay in the array.
        FileClose(nFile)
        Return (rslt)
    End Function

    ''' <summary>
    ''' Splits one CSV line on commas into 1-based fields and reads X, Y and Z from the configured
    ''' start column. Returns True only for a line that contains a comma and a start column of 18 or
    ''' less.
    ''' </summary>
    Private Function AreaBundry_GetBundryDat(ByVal sLine As String, ByRef pt As Pt_Type) As Boolean
        Dim iInstring As Short
        ' Index 0 is unused. Fields go into elements 1 to 20, and anything after the 19th comma
        ' stays in element 20.
        Dim sRetBuff(20) As String


        On Error GoTo ErrorHandler

        Dim i As Short
        Dim rslt As Boolean
        Dim npType, npStartRetsu, npZ0 As Short

        rslt = False
        npType = Current.nType
        npStartRetsu = Current.nStartRetsu
        npZ0 = Current.nZdata0

        'ﾃﾞｰﾀの切り出し
        i = 1
        iInstring = InStr(1, sLine, ",", CompareMethod.Text)
        If (iInstring <> 0) Then
            ' For example, "1,100.5,200.25,3.0" gives fields 1 to 4 as "1", "100.5", "200.25" and
            ' "3.0". With start column 2, this yields X=100.5, Y=200.25 and Z=3.0.
            Do While iInstring <> 0 And i < 20
                sRetBuff(i) = Microsoft.VisualBasic.Left(sLine, iInstring - 1)
                i = i + 1
                sLine = Mid(sLine, iInstring + 1)
                iInstring = InStr(1, sLine, ",", CompareMethod.Text)
            Loop

            '最後のコンマ後の値
            sRetBuff(i) = sLine

            ' The limit of 18 keeps Z, at the start column plus 2, within field 20. Val turns
            ' empty or non-numeric fields into 0.
            If (npStartRetsu <= 18) Then
                pt.X = Val(sRetBuff(npStartRetsu))
                pt.Y = Val(sRetBuff(npStartRetsu + 1))
                ' Z is forced to 0 for lightweight polylines, which are drawn from X and Y only,
                ' and when the Z-zero option is 1.
                If npType = 1 Or npZ0 = 1 Then
                    pt.Z = 0#
                Else
                    pt.Z = Val(sRetBuff(npStartRetsu + 2))
                End If
                rslt = True
            End If
        End If

        Return (rslt)
        Exit Function
ErrorHandler:
        ' Errors are shown with their number, source and description, and the line counts as
        ' rejected.
        If Err.Number <> 0 Then MsgBox("ｴﾗｰ番号 " & Str(Err.Number) & Err.Source & " でｴﾗｰが発生しました。" & vbCr & Err.Description, vbOKOnly, "ｴﾗｰ")
        Return (False)
    End Function

    ''' <summary>
    ''' Rebuilds the list box with one row per point: a 1-based index and X, Y and Z, each passed to
    ''' GetAddStr with the widths from Current and a space fill character.
    ''' </summary>
    Private Function AreaBundry_AddListBundryDat() As Boolean
        Dim ii As Short
        Dim sLine As String
        Dim ptBundry As Pt_Type
        Dim nddInd, nddDat, nIndex As Short
        Dim rslt As Boolean


        lstBundryDat.Items.Clear()
        '境界ﾃﾞｰﾀがない場合
        If 3 > ptBundryNum Then
            ' With fewer than three points, the list is left empty.
            rslt = False
        Else
            nIndex = 1
            nddInd = Current.nIndexKeta
            nddDat = Current.nDataKeta
            For ii = 0 To ptBundryNum - 1
                ptBundry = ptBundryDat(ii)
                sLine = GetAddStr(Format(nIndex, ""), nddInd, " ", False) & " " & GetAddStr(Format(ptBundry.X, ""), nddDat, " ", False) & " " & GetAddStr(Format(ptBundry.Y, ""), nddDat, " ", False) & " " & GetAddStr(Format(ptBundry.Z, ""), nddDat, " ", False)
                lstBundryDat.Items.Add(sLine)
                nIndex = nIndex + 1
            Next ii
        End If
        ' The function reports True in both branches.
        rslt = True
        AreaBundry_AddListBundryDat = rslt
    End Function

    ''' <summary>
    ''' Draws the loaded points in the style chosen by Current.nType, on the layer selected in the
    ''' combo. Returns False when there are fewer than three points or an error occurs.
    ''' </summary>
    Public Function AreaBundry_Draw_Main() As Boolean
        Dim nType, nClose As Short
        Dim ii As Short
        Dim it As Integer
        Dim pt, pt0 As Pt_Type

        Dim layerName As String
        Dim lwp As Gd.Polyline
        Dim p3d As Gd.Polyline3d
        Dim db_point1 As Double() = New Double(2) {}
        Dim db_point2 As Double() = New Double(2) {}

        On Error GoTo ErrorHandler

        Dim points As Double() = Nothing

        '作図実行の要件が無い場合にReturn False
        If (ptBundryNum < 3) Then
            Return (False)
        End If

        '作図レイヤー取得
        layerName = nLayer.Items(nLayer.SelectedIndex).ToString

        '作図形式、閉合設定値の取得
        nType = Current.nType           '境界線図形の指定（0:線分、1:ﾗｲﾄｳｪｲﾄﾎﾟﾘｺﾝ、2:3ﾎﾟﾘｺﾝ）
        ' Only 1 is treated as closed. Any other value leaves the figure open.
        nClose = Current.nClose        '境界線の閉合(0:開放、1:閉合)

        '描画の初期処理
        Call AreaBundry_Draw_init()

        'レイヤー設定
        GrxCAD.ApplicationServices.Application.SetSystemVariable("CLAYER", layerName)

        '境界線の描画実行
        it = 0  ' 配列インデックス初期化
        ' A type other than 0, 1 or 2 draws nothing, but the variables are still restored and True
        ' is returned.
        Select Case nType
            Case 0

                '線分
                For ii = 0 To (ptBundryNum - 2)
                    ' Each consecutive pair becomes its own Line, committed in its own
                    ' transaction. Four points give three lines, plus a fourth from the last point
                    ' back to the first when closed.
                    pt0 = ptBundryDat(ii)
                    pt = ptBundryDat(ii + 1)
                    db_point1(0) = pt0.X
                    db_point1(1) = pt0.Y
                    db_point1(2) = pt0.Z
                    db_point2(0) = pt.X
                    db_point2(1) = pt.Y
                    db_point2(2) = pt.Z
                    AddLine(db_point1, db_point2)
                Next ii
                If (nClose = 1) Then
                    '終端から始点へ作画
                    pt0 = ptBundryDat(ptBundryNum - 1)
                    pt = ptBundryDat(0)
                    db_point1(0) = pt0.X
                    db_point1(1) = pt0.Y
                    db_point1(2) = pt0.Z
                    db_point2(0) = pt.X
                    db_point2(1) = pt.Y
                    db_point2(2) = pt.Z
                    AddLine(db_point1, db_point2)
                End If
            Case 1

                'ﾗｲﾄｳｪｲﾄﾎﾟﾘｺﾝ
                For ii = 0 To (ptBundryNum - 1)
                    pt = ptBundryDat(ii)

                    ' Builds the flat list x1,y1,x2,y2,… that AddLightWeightPolyline expects, so n
                    ' points give 2n values.
                    ReDim Preserve points(it)
                    points(it) = pt.X
                    it += 1

                    ReDim Preserve points(it)
                    points(it) = pt.Y
                    it += 1
                Next ii

                lwp = AddLightWeightPolyline(points, nClose)
                If (nClose = 1) Then
                    lwp.Closed = True
                    GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
                End If
            Case 2

                '3ﾎﾟﾘｺﾝ
                For ii = 0 To (ptBundryNum - 1)
                    pt = ptBundryDat(ii)

                    ' Same as above but with x,y,z triples, so n points give the 3n values that
                    ' Add3DPoly expects.
                    ReDim Preserve points(it)
                    points(it) = pt.X
                    it += 1

                    ReDim Preserve points(it)
                    points(it) = pt.Y
                    it += 1

                    ReDim Preserve points(it)
                    points(it) = pt.Z
                    it += 1
                Next ii

                p3d = Add3DPoly(points, nClose)
                If (nClose = 1) Then
                    p3d.Closed = True
                    GrxCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
                End If
        End Select

        '描画の終了処理
        Call AreaBundry_Draw_term()

        Return (True)

        Exit Function
ErrorHandler:
        ' Variables saved by AreaBundry_Draw_init are restored on the error path too.
        Call AreaBundry_Draw_term()
        Return (False)
    End Function

    ''' <summary>
    ''' Saves OSNAPCOORD and PLINETYPE, then turns off blips and running object snaps. Only
    ''' OSNAPCOORD and PLINETYPE are restored by AreaBundry_Draw_term.
    ''' </summary>
    Private Sub AreaBundry_Draw_init()
        'ブリップモードをオフにする
        GrxCAD.ApplicationServices.Application.SetSystemVariable("BLIPMODE", 0)

        'OSNAPCOORDの設定記録と変更
        gsOsnapcoord = GrxCAD.ApplicationServices.Application.GetSystemVariable("OSNAPCOORD")
        ' OSNAPCOORD is set to 1, so coordinates passed to commands are taken as typed rather than
        ' snapped.
        GrxCAD.ApplicationServices.Application.SetSystemVariable("OSNAPCOORD", 1)

        'PLINETYPEの設定記録
        gsPlinetype = GrxCAD.ApplicationServices.Application.GetSystemVariable("PLINETYPE")

        'OSMODE変更無効化
        GrxCAD.ApplicationServices.Application.SetSystemVariable("OSMODE", 0)


    End Sub

    ''' <summary>
    ''' Writes back the two saved values, converting them with Val because they were stored as
    ''' strings.
    ''' </summary>
    Private Sub AreaBundry_Draw_term()
        'OSNAPCOORDを変更前に戻す
        GrxCAD.ApplicationServices.Application.SetSystemVariable("OSNAPCOORD", Val(gsOsnapcoord))
        'PLINETYPEを変更前に戻す
        GrxCAD.ApplicationServices.Application.SetSystemVariable("PLINETYPE", Val(gsPlinetype))
    End Sub

    ''' <summary>
    ''' Draws through command strings sent with D_Command instead of database calls, using the same
    ''' point list and settings.
    ''' </summary>
    Public Function AreaBundry_Draw_Main_old() As Boolean
        Dim rslt As Boolean

        rslt = False
        '作図実行の要件が無い場合にReturn False
        If (ptBundryNum < 3) Then
            AreaBundry_Draw_Main_old = False
            Exit Function
        End If

        Dim nType, nClose As Short
        Dim sLayer As String
        Dim sMacroName, sCmd As String
        Dim sdata As String
        Dim ii As Short
        Dim pt As Pt_Type


        '作図レイヤー取得
        sLayer = nLayer.Items(nLayer.SelectedIndex).ToString

        '作図形式、閉合設定値の取得
        nType = Current.nType           '境界線図形の指定（0:線分、1:ﾗｲﾄｳｪｲﾄﾎﾟﾘｺﾝ、2:3ﾎﾟﾘｺﾝ）
        nClose = Current.nClose        '境界線の閉合(0:開放、1:閉合)

        'コマンドマクロ名の設定
        Select Case nType
            ' PLINETYPE is set inside the macro string. This is why AreaBundry_Draw_init records
            ' PLINETYPE and AreaBundry_Draw_term restores it.
            Case 0 '線分
                sMacroName = ".line"
            Case 1 'ﾗｲﾄｳｪｲﾄﾎﾟﾘｺﾝ
                sMacroName = "plinetype 1 .pline"
            Case 2 '3ﾎﾟﾘｺﾝ
                sMacroName = "plinetype 0 .3dpoly"
            Case Else
                sMacroName = ".line"
        End Select

        '描画の初期処理
        Call AreaBundry_Draw_init()

        ' Starts an UNDO group, sets the drawing layer and sets a status-line message before the
        ' drawing command is issued.
        sCmd = "UNDO BE "
        sCmd = sCmd & "-LAYER S " & sLayer & vbCr & " "
        sCmd = sCmd & "MODEMACRO 境界作図中…" & vbCr
        Call D_Command(sCmd)
        sCmd = sMacroName
        Call D_Command(sCmd)
        sCmd = " "
        For ii = 0 To ptBundryNum - 1 '作図実行
            pt = ptBundryDat(ii)
            ' Type 1 sends "x,y" and the other types send "x,y,z", one point per D_Command call.
            If (nType = 1) Then
                sdata = Format(pt.X, "") & "," & Format(pt.Y, "")
            Else
                sdata = Format(pt.X, "") & "," & Format(pt.Y, "") & "," & Format(pt.Z, "")
            End If
            sCmd = " " & sdata
            Call D_Command(sCmd)
        Next ii

        '履歴掃き捨て
        If (nClose = 1) Then
            ' " C " closes the figure back to its first point, and two spaces end the command
            ' without closing.
            sCmd = " C "
        Else
            sCmd = "  "
        End If
        Call D_Command(sCmd)

        Call AreaBundry_Draw_term()

        AreaBundry_Draw_Main_old = rslt
    End Function

    '
    '   ADDLINE
    '
    '       line = ADDLINE(startPoint, endPoint)
    '
    '   Draws a single line on the current document.
    '
    '   Parameters:
    '
    '       startPoint   xyz of starting point
    '       endPoint     xyz of ending point
    '
    '   Returns:
    '
    '       line         entity of the line
    '
    Public Function AddLine(
    ByRef startPoint As Double(),
    ByRef endPoint As Double()) As Gd.Line

        ' Adds one Line to model space of the active document inside its own transaction,
        ' committed before returning.
        Dim db As Gd.Database =
            GrxCAD.ApplicationServices.Application.DocumentManager.
                MdiActiveDocument.Database

        Dim ln As Gd.Line = Nothing

        Using trans As Gd.Transaction =
            db.TransactionManager.StartTransaction()

            Dim btable As Gd.BlockTable = trans.
                    GetObject(db.BlockTableId, Gd.OpenMode.ForRead)
            Dim btrecord As Gd.BlockTableRecord = trans.
                    GetObject(
                        btable(Gd.BlockTableRecord.ModelSpace),
                        Gd.OpenMode.ForWrite)

            ' The caller's arrays are read into new Point3d values, so reusing the same arrays
            ' between calls does not change lines already drawn.
            Using line As New Gd.Line(
            New G3.Point3d(startPoint(0), startPoint(1), startPoint(2)),
            New G3.Point3d(endPoint(0), endPoint(1), endPoint(2)))

                btrecord.AppendEntity(line)
                trans.AddNewlyCreatedDBObject(line, True)
                ln = line
            End Using
            trans.Commit()
        End Using

        Return (ln)

    End Function

    '
    '   ADDLIGHTWEIGHTPOLYLINE
    '
    '       polyLine = ADDLIGHTWEIGHTPOLYLINE(points, nClose)
    '
    '   Draws a single lightweight polyline on the current document.
    '
    '   Parameters:
    '
    '       points   xy of vertices
    '           x1,y1,x2,y2,...,xn,yn
    '       nClose   1 to close the polyline
    '
    '   Returns:
    '
    '       polyLine
    '
    Public Function AddLightWeightPolyline(
    ByRef points As Double(),
    ByRef nClose As Short) As Gd.Polyline

        ' Builds a lightweight polyline from a flat x,y array and appends it to model space of the
        ' active document in one committed transaction.
        Dim db As Gd.Database =
            GrxCAD.ApplicationServices.Application.DocumentManager.
                MdiActiveDocument.Database

        Dim lwp As Gd.Polyline = Nothing

        Using trans As Gd.Transaction =
            db.TransactionManager.StartTransaction()

            Dim btable As Gd.BlockTable = trans.
                GetObject(db.BlockTableId, Gd.OpenMode.ForRead)
            Dim btrecord As Gd.BlockTableRecord = trans.
                GetObject(
                    btable(Gd.BlockTableRecord.ModelSpace),
                    Gd.OpenMode.ForWrite)

            Using pLine As New Gd.Polyline()

                ' The vertex count is half the array length. Each vertex gets index i, zero bulge
                ' and zero start and end widths.
                For i As Integer = 0 To (points.Length / 2) - 1
                    pLine.AddVertexAt(
                        i, New G3.Point2d(points(i * 2), points(i * 2 + 1)),
                        0.0, 0.0, 0.0)
                Next

                If (nClose = 1) Then
                    pLine.Closed = True
                End If

                btrecord.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)
                lwp = pLine
            End Using
            trans.Commit()
        End Using

        Return (lwp)

    End Function

    '
    '   ADD3DPOLY
    '
    '       polyLine = ADD3DPOLY(points, nClose)
    '
    '   Draws a single 3D polyline on the current document.
    '
    '   Parameters:
    '
    '       points   xyz of vertices
    '           x1,y1,z1,x2,y2,z2,...,xn,yn,zn
    '       nClose   1 to close the polyline
    '
    '   Returns:
    '
    '       polyLine
    '
    Public Function Add3DPoly(
    ByRef points As Double(),
    ByRef nClose As Short) As Gd.Polyline3d

        ' Builds a 3D polyline from a flat x,y,z array in model space of the active document, in
        ' one committed transaction.
        Dim db As Gd.Database =
            GrxCAD.ApplicationServices.Application.DocumentManager.
                MdiActiveDocument.Database

        Dim p3d As Gd.Polyline3d = Nothing

        Using trans As Gd.Transaction =
            db.TransactionManager.StartTransaction()

            Dim btable As Gd.BlockTable = trans.
                GetObject(db.BlockTableId, Gd.OpenMode.ForRead)
            Dim btrecord As Gd.BlockTableRecord = trans.
                GetObject(
                    btable(Gd.BlockTableRecord.ModelSpace),
                    Gd.OpenMode.ForWrite)

            Using pLine As New Gd.Polyline3d()

                If (nClose = 1) Then
                    pLine.Closed = True
                End If

                ' The polyline is appended to model space and registered with the transaction
                ' before any vertex is added, so its vertices belong to a polyline that is already
                ' in the database.
                btrecord.AppendEntity(pLine)
                trans.AddNewlyCreatedDBObject(pLine, True)

                ' The vertex count is the array length divided by 3. Each vertex is registered
                ' with the transaction right after AppendVertex.
                For i As Integer = 0 To (points.Length / 3) - 1
                    Using vertex As New Gd.PolylineVertex3d(
                    New G3.Point3d(
                    points(i * 3), points(i * 3 + 1), points(i * 3 + 2)))
                        pLine.AppendVertex(vertex)
                        trans.AddNewlyCreatedDBObject(vertex, True)
                    End Using
                Next

                p3d = pLine
            End Using
            trans.Commit()
        End Using

        Return (p3d)
    End Function

End Class
