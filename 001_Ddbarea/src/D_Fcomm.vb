' Path, string and file helpers that share only the constants declared here. GetSpritPathName and
' GetFileName break a Windows path into parts. D_GetCurrentDirectory reads D_Comm.gsUnitDir, cuts
' it at the first null character through StripTerminator, then ensures a trailing separator
' through AddDirSep. The D_*Get parsers take the leading field of a text line, ending at a space,
' quote or semicolon, and return -1 or an empty string when no field ends there. D_FileExists
' unquotes its argument with strUnQuoteString, then probes the path by opening it.
Option Strict Off
Option Explicit On
Imports gmap.net, gmap.net.WindowsForms.Markers
Imports gmap.net.WindowsForms
Module D_Fcomm
    '------------------------------------------------------------------------------------------------------------
    '   サブルーチン
    '------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------
    '   変数
    '------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------
    '   型
    '------------------------------------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------
    '   定数
    '------------------------------------------------------------------------------------------------------------
    Public Const gintMAX_SIZE As Short = 255
    Public Const gstrNULL As String = ""
    Public Const gstrSEP_DIR As String = "\"
    Public Const gstrSEP_URLDIR As String = "/"
    Public Const gstrQUOTE As String = """"
    Public Const gstrCOLON As String = ":"
    Public Const gintMAX_PATH_LEN As Short = 260
    '   Windows APIの宣言
    Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (
                                         ByVal lpBuffer As String,
                                         ByVal nSize As Integer) As Integer
    Declare Function GetCurrentDirectory Lib "kernel32" Alias "GetCurrentDirectoryA" (
                                         ByVal nBufferLength As Integer,
                                         ByVal lpBuffer As String) As Integer

    '******************************************************************************
    '   機能    ： パス名を分割する
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function GetSpritPathName(ByVal sPath As String, ByRef sSprit() As String) As Boolean
        Dim nSizePath, nPaSpoint, nPaEpoint As Integer

        nSizePath = Len(sPath)

        '   : を探す
        nPaSpoint = InStr(1, sPath, gstrCOLON, CompareMethod.Text)
        ' Without a colon the function returns False and leaves sSprit untouched; otherwise the
        ' caller's array must have indexes 0 to 3.
        If nPaSpoint = 0 Then
            GetSpritPathName = False
            Exit Function
        End If
        ' Drive part, colon included: "C:\data\map.txt" gives "C:".
        sSprit(0) = Left(sPath, nPaSpoint)
        '   パス.拡張子を探す
        nPaEpoint = InStrRev(sPath, ".")
        ' A dot counts as the extension only if it follows the last backslash, so "C:\v1.2\map"
        ' takes the Else branch.
        If nPaEpoint > InStrRev(sPath, gstrSEP_DIR) Then
            ' Trace for "C:\data\map.txt": colon at 2, last backslash at 8, dot at 12, giving
            ' ".txt" here, "map" as the name (3 characters from 9) and "\data\" as the folder (6
            ' characters from 3).
            sSprit(3) = Mid(sPath, nPaEpoint)
            '   パスをの区切り文字を探す
            Dim nPos As Integer = InStrRev(sPath, gstrSEP_DIR)
            '   パスを求める
            sSprit(2) = Mid(sPath, nPos + 1, nPaEpoint - nPos - 1)
            '   パスを求める
            sSprit(1) = Mid(sPath, nPaSpoint + 1, nPos - nPaSpoint)
        Else
            ' With no dot after the last \, everything after the colon, file name included, is
            ' returned as the folder.
            sSprit(2) = gstrNULL
            sSprit(3) = gstrNULL
            sSprit(1) = Mid(sPath, nPaSpoint + 1)
        End If
        GetSpritPathName = True
    End Function

    '******************************************************************************
    '   機能    ： 
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function GetFileName(ByVal strPath As String) As String
        Dim i As Short
        Dim sPath As String

        sPath = strPath
        ' Each pass drops everything through the first backslash, or the first colon when no
        ' backslash is left, until neither remains: "C:\data\map.txt" becomes "data\map.txt", then
        ' "map.txt"; "A:map.txt" becomes "map.txt".
        Do
            '   Ａドライブの場合を考慮して":"を追加
            i = InStr(sPath, gstrSEP_DIR)
            If i = 0 Then
                i = InStr(sPath, gstrCOLON)
            End If

            If i <> 0 Then
                sPath = Right(sPath, Len(sPath) - i)
            Else
                GetFileName = sPath
                Exit Do
            End If
        Loop While True

    End Function

    '******************************************************************************
    '   機能    ： ./ なしの相対パスを得る
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function D_GetCurrentDirectory() As String
        Dim strDir As String

        strDir = D_Comm.gsUnitDir
        ' 後ろの不正な文字を取り除く
        strDir = StripTerminator(strDir)

        AddDirSep(strDir)

        D_GetCurrentDirectory = strDir
    End Function

    '******************************************************************************
    '   機能    ： 文字列の終端を”\0”の前で切り取る
    '   入力    ： 
    '   出力    ： 
    '   注意事項： 
    '******************************************************************************
    Public Function StripTerminator(ByVal strString As String) As String
        Dim intZeroPos As Short

        ' Text written by the API into a padded buffer ends at the first null; a null in the first
        ' position yields an empty string.
        intZeroPos = InStr(strString, vbNullChar)
        If intZeroPos > 0 Then
            StripTerminator = Left(strString, intZeroPos - 1)
        Else
            StripTerminator = strString
        End If
    End Function

    '******************************************************************************
    '   機能    ： パス名の終わりに￥が無ければ追加する
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Sub AddDirSep(ByRef strPathName As String)
        ' The test trims both ends, but the append only trims the right, so leading spaces stay; a
        ' path already ending in "/" or "\" is left unchanged, including any trailing blanks.
        If Right$(Trim$(strPathName), Len(gstrSEP_URLDIR)) <> gstrSEP_URLDIR And Right$(Trim$(strPathName), Len(gstrSEP_DIR)) <> gstrSEP_DIR Then
            strPathName = RTrim$(strPathName) & gstrSEP_DIR
        End If
    End Sub

    '******************************************************************************
    '   機能    ：実行モジュールのパス名を求める
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function D_GetAppDir() As String
        D_GetAppDir = gstrNULL
    End Function
    '******************************************************************************
    '   機能    ：
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function D_GetUnitDir(ByRef sSysName As String, ByRef sUnitName As String) As String


        D_GetUnitDir = gstrNULL
    End Function
    'Doubleの文字列を返す
    Public Function D_DoubleGet(ByVal sLine As String) As Double
        On Error GoTo L0
        Dim ia As Short
        Dim nData As Double
        ' Set before parsing so that an error jumping to L0 also returns -1.
        D_DoubleGet = -1

        '   見出し語、コードへ
        nData = -1
        ia = InStr(sLine, " ")
        If ia > 0 Then
            ' Val reads the text up to the first space and stops at the first non-numeric
            ' character: "12.5 m" gives 12.5, "abc 1" gives 0, and a line with no space keeps -1.
            nData = Val(Left(sLine, ia))
        End If
        D_DoubleGet = nData

        Exit Function
L0:

    End Function
    'INTEGERの文字列を返す
    Public Function D_IntegerGet(ByVal sLine As String) As Short
        On Error GoTo L0
        Dim ia, nData As Short
        D_IntegerGet = -1

        '   見出し語、コードへ
        nData = -1
        ia = InStr(sLine, " ")
        If ia > 0 Then
            ' The Double from Val is converted to Short with banker's rounding, so "2.5 x" gives
            ' 2; a value beyond the Short range raises an error, and L0 returns the -1 set
            ' earlier.
            nData = Val(Left(sLine, ia))
        End If
        D_IntegerGet = nData

        Exit Function
L0:

    End Function
    'Stringの文字列を返す
    Public Function D_StringGet(ByVal sLine As String) As String
        Dim ia As Short
        Dim strData As String

        '   エラー処理
        D_StringGet = gstrNULL

        strData = gstrNULL

        '   エラー処理
        On Error GoTo Error_Align

        '   見出し語、コードへ
        ia = InStr(sLine, " ")
        If ia > 0 Then
            ' The returned field keeps its trailing space: "abc def" gives "abc ".
            strData = Left(sLine, ia)
        End If
        D_StringGet = strData

        Exit Function

        '   エラー処理
Error_Align:
    End Function
    Public Function D_StringGet2(ByVal sLine As String) As String
        Dim ia As Short
        Dim strData As String

        '   エラー処理
        D_StringGet2 = gstrNULL

        strData = gstrNULL

        '   エラー処理
        On Error GoTo Error_Align

        ' A leading quote marks a quoted field: "\"a b\" c" gives "a b". Without a closing quote
        ' the field ends at the first space. An unquoted field ends before the first space, so
        ' "abc def" gives "abc"; no space gives an empty string.
        If Left(sLine, 1) = gstrQUOTE Then
            sLine = Mid(sLine, 2)
            '   見出し語、コードへ
            ia = InStr(sLine, gstrQUOTE)
            If ia > 0 Then
                strData = Left(sLine, ia - 1)
            Else
                ia = InStr(sLine, " ")
                If ia > 0 Then
                    strData = Left(sLine, ia - 1)
                End If
            End If
        Else
            ia = InStr(sLine, " ")
            If ia > 0 Then
                strData = Left(sLine, ia - 1)
            End If
        End If
        D_StringGet2 = strData

        Exit Function

        '   エラー処理
Error_Align:
    End Function
    'Stringの文字列を返す
    Public Function D_StringGet3(ByVal sLine As String) As String
        Dim ia As Short
        Dim strData As String

        '   エラー処理
        D_StringGet3 = gstrNULL

        strData = gstrNULL

        '   エラー処理
        On Error GoTo Error_Align

        '   見出し語、コードへ
        ia = InStr(sLine, ";")
        If ia > 0 Then
            strData = Left(sLine, ia - 1)
            strData = Trim(strData)
        End If
        D_StringGet3 = strData

        Exit Function

        '   エラー処理
Error_Align:
    End Function
    '******************************************************************************
    '   機能    ： ある絶対パスをもったファイル名が存在するかチェックする
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function D_FileExists(ByVal strPathName As String) As Short
        '   エラー発生時の処理　'ｖ２４２．１
        On Error Resume Next

        ' Quotes are removed first, so a quoted path with spaces can be tested.
        strPathName = strUnQuoteString(strPathName)

        'ファイル指定の場合、末尾の「\」を削除
        If Right(strPathName, 1) = gstrSEP_DIR Then

            strPathName = Left(strPathName, Len(strPathName) - 1)

        End If

        Dim nFileNo As Short
        '   空いているファイル番号を取得
        nFileNo = FreeFile()
        '   指定されたファイルを読み込みで開く
        FileOpen(nFileNo, strPathName, OpenMode.Input)

        'ファイルが有る場合は-1、無い場合(エラー発生)は0がセットされる
        D_FileExists = IIf(Err.Number = 0, True, False)

        'ファイルを閉じる
        FileClose(nFileNo)
        'エラーオブジェクトをリセット
        Err.Clear()

    End Function

    '******************************************************************************
    '   機能    ：　" が前後に存在したら各々取り除く
    '   入力    ：
    '   出力    ： Function
    '   注意事項：
    '******************************************************************************
    Public Function strUnQuoteString(ByVal strQuotedString As String) As String
        strQuotedString = Trim(strQuotedString)
        ' Quotes are removed only when they are present at both ends, after trimming: "  \"C:\a
        ' b\"  " gives C:\a b.
        If Mid(strQuotedString, 1, 1) = gstrQUOTE And Right(strQuotedString, 1) = gstrQUOTE Then
            strQuotedString = Mid(strQuotedString, 2, Len(strQuotedString) - 2)
        End If

        strUnQuoteString = strQuotedString
    End Function

    ''' <summary>
    ''' Pads sStr to nLen with the first character of sAddStr, on the left when bFlg is True and on
    ''' the right otherwise: ("7", 3, "0", True) gives "007". Strings already nLen long or longer
    ''' come back unchanged, never cut. sAddStr must not be empty, because CChar of empty text
    ''' raises.
    ''' </summary>
    Public Function GetAddStr(ByVal sStr As String, ByVal nLen As Short, ByVal sAddStr As String, ByVal bFlg As Boolean) As String

        Dim sTmp, sAdd As String

        sTmp = Left(sAddStr, 1)
        sAdd = New String(CChar(sTmp), nLen)
        If Len(sStr) < nLen Then
            If bFlg Then
                '           ２５５．００の時困るので
                If Len(sStr) = nLen Then
                Else
                    sStr = Left(sAdd, nLen - Len(sStr)) & sStr
                End If
            Else
                '           ２５５．００の時困るので
                If Len(sStr) = nLen Then
                Else
                    sStr = sStr & Left(sAdd, nLen - Len(sStr))
                End If
            End If
        End If

        GetAddStr = sStr

    End Function
    '************************************************************************
    '   機能    :
    '   入力    :
    '   出力    :
    '   注意事項:
    '************************************************************************
    Public Function MiscReportUser(ByRef sMsg As String, ByRef sTitle As String, Optional ByRef buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As Object
        ' Returns the MsgBoxResult of the button pressed, boxed as Object, so callers compare it
        ' with MsgBoxResult values.
        MiscReportUser = MsgBox(sMsg, buttons, sTitle)
    End Function
    ''' <summary>
    ''' Scans string1 backwards, one character at a time, testing each against the Like pattern
    ''' string2, and returns the 1-based position of the last match at or before the start:
    ''' ("a1b2c", "#") gives 4. The start is position i, or the end of the string when i is 0 or
    ''' omitted.
    ''' </summary>
    Public Function InStrRevLike(ByRef string1 As String, ByRef string2 As String, Optional ByRef i As Short = Nothing) As Short

        '   エラー処理
        On Error GoTo L0
        Dim k As Short

        InStrRevLike = 0

        '   文字列1の長さ=0の場合 戻り値=0
        If Len(string1) = 0 Then
            Exit Function
        End If

        '   文字列2の長さ=0の場合 戻り値=文字列1の長さ
        If Len(string2) = 0 Then
            InStrRevLike = Len(string1)
            Exit Function
        End If

        '   文字列3の長さ=0の場合 iの値が0の場合 
        '   戻り値=文字列1の長さ
        If i = 0 Then
            k = Len(string1)
        Else
            k = i
        End If

        '   文字列1と文字列2を後ろから比較して一致した場合 戻り値=位置
        Dim j As Short
        ' When nothing matches, the loop reaches j = 0, where Mid raises; the error jumps to L0,
        ' and the function returns the 0 set earlier.
        For j = k To 0 Step -1
            If Mid(string1, j, 1) Like string2 Then
                InStrRevLike = j
                Exit Function
            End If
        Next j

        '   エラー処理
L0:

    End Function

End Module
