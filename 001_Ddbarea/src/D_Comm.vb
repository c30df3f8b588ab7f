' Runs the DDBAREA CAD command and keeps its settings in an AD_Type record. The command first
' reads eleven space-free strings from the active document's command line into the module-wide
' Current record and gsUnitDir, then shows the AreaBundry dialog modally. The load and save
' routines move an AD_Type between memory and three text files: a .tmp file under gsUnitDir, and
' .dat and .def files in the directory D_GetUnitDir returns. The .dat layout written by
' D_AreaBundryDatSave is the one D_AreaBundryDatLoad reads back. Helpers fill a layer combo box
' from the drawing, close a form, and send a command string to the active document.
Option Strict Off
Option Explicit On

Imports GrxCAD.ApplicationServices
Imports GrxCAD.EditorInput

Module D_Comm

    ''' <summary>
    ''' Settings record shared by every load and save routine here: seven Short values, a layer
    ''' name, a data file name and a data file path.
    ''' </summary>
    Public Structure AD_Type
        Dim nType As Short
        Dim nClose As Short
        Dim nStartGyo As Short
        Dim nStartRetsu As Short
        Dim nZdata0 As Short
        Dim nIndexKeta As Short
        Dim nDataKeta As Short
        Dim sLayer As String
        Dim sDatFName As String
        Dim sDatFPath As String
    End Structure

    Public Structure Pt_Type
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
    End Structure

    ''' <summary>
    ''' Module-wide settings, filled field by field by D_AreaBundryDataSet before the dialog opens.
    ''' </summary>
    Public Current As AD_Type

    ''' <summary>
    ''' A Declare without Unicode or Auto marshals String as ANSI, and the Alias binds ShellExecute
    ''' to its ANSI export to match.
    ''' </summary>
    Public Declare Function WinExec Lib "kernel32" (ByVal lpCmdLine As String, ByVal nCmdShow As Integer) As Integer
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    Public Const OkLabel As String = "OK"
    Public Const frmMB_CANCEL As String = "CANCEL"

    ''' <summary>
    ''' Win32 values: CREATE_NEW is a file creation mode, and SW_SHOW and SW_SHOWNORMAL are
    ''' show-window codes for nCmdShow or nShowCmd.
    ''' </summary>
    Public Const CREATE_NEW As Short = 1
    Public Const SW_SHOW As Short = 5
    Public Const SW_SHOWNORMAL As Short = 1

    ''' <summary>
    ''' Data file name written as the last value line of Ddbarea.dat. D_AreaBundryDefLoad sets it,
    ''' and D_AreaBundryDatSave replaces an empty value with "####".
    ''' </summary>
    Public gsBundyDatfile As String


    ''' <summary>
    ''' Set by D_AreaBundryDataSet with a trailing backslash, so file names can be appended
    ''' directly.
    ''' </summary>
    Public gsUnitDir As String      '単位作業ディレクトリ　****\**\

    ''****************************************************************************************
    ''
    ''   機能：  配水管　区域内分岐入力
    ''   返値：　なし
    ''  
    ''****************************************************************************************
    <GrxCAD.Runtime.CommandMethod("DDBAREA")>
    Sub START_Ddbarea()

        ' Any runtime error, including one raised while the dialog is open, ends the command
        ' without a message.
        On Error GoTo ErrorHandle
        'AreaBundryファイルのデータを設定
        If Not D_AreaBundryDataSet() Then
            Call MiscReportUser("ﾃﾞｰﾀの設定に失敗しました。", "エラー", MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' ShowDialog blocks until the form closes, and Dispose then releases it.
        Dim cdForm As New AreaBundry
        cdForm.ShowDialog()
        cdForm.Dispose()

        Exit Sub


ErrorHandle:
        Exit Sub
    End Sub

    '''****************************************************************************************
    '''
    '''   機能：  配水管　区域内分岐入力　モードのデータ装填
    '''   返値：　true or false
    '''  
    '''****************************************************************************************
    Function D_AreaBundryDataSet() As Boolean
        Dim result As PromptResult

        On Error GoTo ErrorHandle

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        ' With AllowSpaces False, a space ends the input just as Enter does, so each value must be
        ' a single space-free token.
        Dim opts As New PromptStringOptions("")
        opts.AllowSpaces = False
        result = doc.Editor.GetString(opts)
        ' Option Strict Off lets the string convert implicitly to Short. A non-numeric value, or
        ' one outside the Short range such as "40000", raises an error, and the function returns
        ' False.
        Current.nType = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nClose = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nStartGyo = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nStartRetsu = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nZdata0 = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nIndexKeta = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.nDataKeta = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.sLayer = result.StringResult
        result = doc.Editor.GetString(opts)
        Current.sDatFName = result.StringResult

        'ファイル名がフルパスの場合ichi,datfilename,datfilepathの分割処理もします2017.4.19
        Dim stemp(3) As String
        Call GetSpritPathName(Current.sDatFName, stemp) '三要素に分割します。
        ' When slots 2 and 3 are empty, slots 0 and 1 joined become the path and the name is
        ' cleared. Otherwise the path is cleared and the name stays as entered.
        If stemp(2) = "" And stemp(3) = "" Then 'ファイル名のみの場合
            Current.sDatFName = ""
            Current.sDatFPath = stemp(0) & stemp(1) '4-23 requpateを削除しました。
        Else '三要素の場合
            Current.sDatFPath = ""
        End If


        ' The eleventh and last value is the unit directory.
        result = doc.Editor.GetString(opts)
        'gsUnitDirは\付きにする
        gsUnitDir = Trim(result.StringResult) & "\"

        D_AreaBundryDataSet = True

        Exit Function


ErrorHandle:
        D_AreaBundryDataSet = False
    End Function

    '***********************************************************************************
    '
    '      機能：区域内分岐　処理モードのデータを出力する
    '      引数：　string  row     :result 処理モードデータ
    '      返値：　boolean         :true or false
    '     
    '***********************************************************************************
    Function D_AreaBundryTmpSave(ByRef result As AD_Type) As Boolean
        Dim hfname As String
        Dim fileno As Short

        On Error GoTo ErrorHandle

        ' CreateDirectory also creates any missing parent directories.
        If Not System.IO.Directory.Exists(gsUnitDir) Then
            System.IO.Directory.CreateDirectory(gsUnitDir)
        End If

        ' OpenMode.Output truncates the file, so each call replaces the previous contents.
        hfname = gsUnitDir & "Ddbarea.tmp" 'ひとまずデフォルトの設定は単位ディレクトリに作成するのみ
        fileno = FreeFile()

        FileOpen(fileno, hfname, OpenMode.Output)
        ' Str adds a leading space to non-negative numbers, and Trim removes it: 12 gives " 12"
        ' and then "12", while -3 stays "-3". This file has no header or footer lines and does not
        ' store sDatFPath.
        PrintLine(fileno, Trim(Str(result.nType)))
        PrintLine(fileno, Trim(Str(result.nClose)))
        PrintLine(fileno, Trim(Str(result.nStartGyo)))
        PrintLine(fileno, Trim(Str(result.nStartRetsu)))
        PrintLine(fileno, Trim(Str(result.nZdata0)))
        PrintLine(fileno, Trim(Str(result.nIndexKeta)))
        PrintLine(fileno, Trim(Str(result.nDataKeta)))
        PrintLine(fileno, Trim(result.sLayer))
        PrintLine(fileno, Trim(result.sDatFName))
        FileClose(fileno)

        D_AreaBundryTmpSave = True
        Exit Function

ErrorHandle:
        ' Closes the file, reports the error number, source and description, and returns False.
        FileClose(fileno)

        If Err.Number <> 0 Then
            MsgBox("ｴﾗｰ番号 " & Str(Err.Number) & Err.Source & " でｴﾗｰが発生しました。" & vbCr & Err.Description, , "ｴﾗｰ")
        End If
        D_AreaBundryTmpSave = False
    End Function

    Function D_AreaBundryDatLoad(ByRef result As AD_Type) As Boolean
        Dim pfile As String
        Dim rowData As String
        Dim fileno As Short
        Dim flg As Boolean

        D_AreaBundryDatLoad = False

        On Error GoTo ErrorHandle


        ' The .dat file lives in the directory from D_GetUnitDir, joined with a backslash.
        pfile = D_GetUnitDir("adprod", "Area") & "\Ddbarea.dat"
        'ファイルが存在しない場合は設定ファイルのデータを設定する
        If Dir(pfile) <> "" Then

            fileno = FreeFile()
            FileOpen(fileno, pfile, OpenMode.Input)
            ' The first line is the "'(" header that D_AreaBundryDatSave writes, so it is skipped.
            ' The closing ")" is never read.
            rowData = LineInput(fileno)
            rowData = LineInput(fileno)
            ' If CShort fails on a non-numeric line, fields assigned earlier keep their new values
            ' and the function returns False.
            result.nType = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nClose = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nStartGyo = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nStartRetsu = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nZdata0 = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nIndexKeta = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.nDataKeta = CShort(Trim(rowData))
            rowData = LineInput(fileno)
            result.sLayer = Trim(rowData)
            rowData = LineInput(fileno)
            result.sDatFName = Trim(rowData)
            FileClose(fileno)
            '####が登録されている時は取り除く
            If result.sDatFName = "####" Then
                result.sDatFName = ""
            End If
            flg = True
        End If

        D_AreaBundryDatLoad = flg

        Exit Function

ErrorHandle:
        FileClose(fileno)
        D_AreaBundryDatLoad = False
    End Function

    Function D_AreaBundryDefLoad(ByRef result As AD_Type) As Boolean
        Dim pfile As String
        Dim fileno As Short

        On Error GoTo ErrorHandle

        pfile = D_GetUnitDir("adprod", "Area") & "\Ddbarea.def"
        'ファイルがない場合は初期値を設定する
        If Dir(pfile) <> "" Then
            fileno = FreeFile()
            FileOpen(fileno, pfile, OpenMode.Input)
            ' The header line is skipped. The seven numbers then go through D_IntegerGet and the
            ' layer through D_StringGet3.
            Call LineInput(fileno)
            result.nType = D_IntegerGet(LineInput(fileno))
            result.nClose = D_IntegerGet(LineInput(fileno))
            result.nStartGyo = D_IntegerGet(LineInput(fileno))
            result.nStartRetsu = D_IntegerGet(LineInput(fileno))
            result.nZdata0 = D_IntegerGet(LineInput(fileno))
            result.nIndexKeta = D_IntegerGet(LineInput(fileno))
            result.nDataKeta = D_IntegerGet(LineInput(fileno))
            result.sLayer = D_StringGet3(LineInput(fileno))
            ' The file-name line is skipped, so sDatFName keeps whatever the caller passed in, and
            ' that value is copied to gsBundyDatfile below.
            Call LineInput(fileno)
            result.sDatFPath = ""
            FileClose(fileno)

            ' An empty layer falls back to "ZATU".
            If result.sLayer = "" Then
                result.sLayer = "ZATU"
            End If
            gsBundyDatfile = result.sDatFName
            D_AreaBundryDefLoad = True
            Exit Function
        Else
            D_AreaBundryDefLoad = False
            Exit Function
        End If

ErrorHandle:
        FileClose(fileno)
        D_AreaBundryDefLoad = False
    End Function

    Function D_AreaBundryDatSave(ByRef result As AD_Type) As Boolean
        Dim hfname As String
        Dim fileno As Short
        Dim x As Boolean

        x = False
        On Error GoTo ErrorHandle

        hfname = D_GetUnitDir("adprod", "Area") & "\Ddbarea.dat"

        ' This changes the global itself, so later saves also write "####" until gsBundyDatfile is
        ' set again. D_AreaBundryDatLoad maps the marker back to empty.
        If gsBundyDatfile = "" Then
            gsBundyDatfile = "####"
        End If

        fileno = FreeFile()
        FileOpen(fileno, hfname, OpenMode.Output)
        ' Layout: an "'(" header, seven numbers, the layer, the file name, then ")".
        ' D_AreaBundryDatLoad expects exactly this.
        PrintLine(fileno, "'(")
        PrintLine(fileno, Trim(Str(result.nType)))
        PrintLine(fileno, Trim(Str(result.nClose)))
        PrintLine(fileno, Trim(Str(result.nStartGyo)))
        PrintLine(fileno, Trim(Str(result.nStartRetsu)))
        PrintLine(fileno, Trim(Str(result.nZdata0)))
        PrintLine(fileno, Trim(Str(result.nIndexKeta)))
        PrintLine(fileno, Trim(Str(result.nDataKeta)))
        PrintLine(fileno, Trim(result.sLayer))
        ' The file name comes from gsBundyDatfile, not from result.sDatFName.
        PrintLine(fileno, gsBundyDatfile)
        PrintLine(fileno, ")")
        FileClose(fileno)
        x = True

        D_AreaBundryDatSave = x
        Exit Function

ErrorHandle:
        FileClose(fileno)

        If Err.Number <> 0 Then
            MsgBox("ｴﾗｰ番号 " & Str(Err.Number) & Err.Source & " でｴﾗｰが発生しました。" & vbCr & Err.Description, , "ｴﾗｰ")
        End If
        D_AreaBundryDatSave = x
    End Function

    Sub D_LayerComboSet(ByRef obj As System.Windows.Forms.ComboBox, ByRef sLayer As String)
        Dim i As Integer        'コントロールマスター分ループ用　カウンタ
        Dim k As Integer

        ' Reads layers from the active document's database in a read-only transaction.
        Dim acCurDb As GrxCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As GrxCAD.DatabaseServices.Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acLyrTbl As GrxCAD.DatabaseServices.LayerTable

            'レイヤーテーブルをオープン
            acLyrTbl = acTrans.GetObject(acCurDb.LayerTableId, GrxCAD.DatabaseServices.OpenMode.ForRead)

            i = 0
            k = 0
            ' i counts only the layers added here, so k matches a list position when the combo
            ' starts empty.
            For Each acObjId As GrxCAD.DatabaseServices.ObjectId In acLyrTbl
                ' レイヤーテーブル レコードをオープン
                Dim acLyrTblRec As GrxCAD.DatabaseServices.LayerTableRecord
                acLyrTblRec = acTrans.GetObject(acObjId, GrxCAD.DatabaseServices.OpenMode.ForRead)
                obj.Items.Add(Trim(acLyrTblRec.Name))
                ' Like treats sLayer as a pattern, and the last matching layer wins. Example: for
                ' layers "0", "ZATU", "DIM" and sLayer "ZATU", k becomes 1. With no match, index 0
                ' is selected.
                If acLyrTblRec.Name Like sLayer Then
                    k = i
                End If
                i = i + 1
            Next
            obj.SelectedIndex = k
        End Using
    End Sub

    ''' <summary>
    ''' Hides and disposes the form, ignoring any error.
    ''' </summary>
    Sub D_CommandEnd(ByRef frm As System.Windows.Forms.Form)

        On Error GoTo ErrorHandle

        frm.Hide()
        frm.Dispose()


        Exit Sub

ErrorHandle:
    End Sub

    Sub D_Command(CmdStr As String)

        On Error GoTo ErrorHandle

        ' An empty string sends nothing.
        If CmdStr = "" Then
            Exit Sub
        End If

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        ' The arguments activate the document, do not wrap up an inactive document, and do not
        ' echo the command.
        Call doc.SendStringToExecute(CmdStr, True, False, False)


        Exit Sub

ErrorHandle:
    End Sub

End Module
