''' <summary>
''' DDBAREA as the user runs it: the stand-in host opens the example drawing (layers 0, ZATU, A, B,
''' C) and reads the command line; a FormScript plays the user in the dialogs. The data files lie in
''' C:/data under a new current folder, where MONO_IOMAP=all finds C:\data\*.csv.
''' </summary>
Public Class DdbareaTests
    Implements IDisposable

    ''' <summary>
    ''' This gives a fresh random folder for each test instance, so CSV files and the unit folder
    ''' never carry over between tests.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Dispose puts this directory back, because the constructor moves the current directory into
    ''' work.
    ''' </summary>
    Private ReadOnly oldDirectory As String = Environment.CurrentDirectory
    Private ReadOnly unit As String = Path.Combine(work, "unit")

    Public Sub New()
        ' On Mono "C:" is an ordinary folder name, so this creates work/C:/data, which is where
        ' the relative "C:/data/" paths land.
        Directory.CreateDirectory(Path.Combine(work, "C:", "data"))
        ' This must come after the folders exist and before WriteCsv, whose relative paths resolve
        ' against the current directory.
        Environment.CurrentDirectory = work
        ' pts has one header row and then three points, which is why the default start row of 2
        ' skips the header and start column 2 skips the No column.
        WriteCsv("pts", "No,X,Y,Z", "1,0,0,1", "2,10,0,2", "3,10,5,3")
        ' two has only two points and no header, so it triggers the too-few-points messages.
        WriteCsv("two", "1,0,0", "2,1,1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDirectory
        Directory.Delete(work, True)
    End Sub

    Private Shared Sub WriteCsv(name As String, ParamArray lines() As String)
        File.WriteAllLines("C:/data/" & name & ".csv", lines)
    End Sub

    ''' <summary>The ten answers: the seven numbers given, layer ZATU, the data file, the unit folder.</summary>
    Private Function Answers(Optional numbers As String = "0 1 2 2 0 4 12", Optional dataFile As String = "C:\data\pts.csv") As String
        ' The answers are joined by single spaces in the order type, close, start row, start
        ' column, Z-to-0, index width, data width, layer, data file, unit folder. A path with a
        ' space would split into two answers.
        Return numbers & " ZATU " & dataFile & " " & unit
    End Function

    ''' <summary>Runs DDBAREA in the host; returns what the host printed of the drawing.</summary>
    Private Function Ddbarea(answers As String, script As FormScript) As String
        Dim output As New StringWriter()
        Dim host As New GrxHost.Host(output)
        ' The command line starts with DDBAREA, followed by the ten answers. drawing.txt is taken
        ' from the test output folder.
        host.Open(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "drawing.txt"), New StringReader("DDBAREA " & answers))
        host.Load(GetType(AreaBundry).Assembly)
        script.Run(host)
        host.PrintDrawing()
        ' Newlines become "|" so a whole drawing can be compared as one string.
        Return output.ToString().Replace(Environment.NewLine, "|")
    End Function

    ''' <summary>The listed points as "No,X,Y,Z".</summary>
    Private Shared Function Rows(form As AreaBundry) As String()
        ' List items are space-padded columns, so empty entries are dropped before rejoining the
        ' columns with commas.
        Return form.lstBundryDat.Items.Cast(Of String)().Select(Function(s) String.Join(",", s.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))).ToArray()
    End Function

    ''' <summary>
    ''' The second case shows that an answer that is not a file name is kept as the data folder,
    ''' with an empty file name, even when a folder name contains a dot.
    ''' </summary>
    <Theory>
    <InlineData("C:\data\pts.csv", "C:\data\pts.csv", "")>
    <InlineData("C:\data.v1\pts", "", "C:\data.v1\pts")>
    Public Sub Ddbarea_ReadsTheTenAnswersAndOpensTheDialog(dataFile As String, name As String, folder As String)
        Dim seen As AD_Type
        Ddbarea(Answers("2 1 2 1 1 5 10", dataFile), New FormScript().Act(Of AreaBundry)(
            Sub(f)
                ' Current is captured while the dialog is open, before Cancel, so it holds exactly
                ' what the answers parsed to.
                seen = Current
                f.Cancel.PerformClick()
            End Sub))
        Assert.Equal({2S, 1S, 2S, 1S, 1S, 5S, 10S}, {seen.nType, seen.nClose, seen.nStartGyo, seen.nStartRetsu, seen.nZdata0, seen.nIndexKeta, seen.nDataKeta})
        ' gsUnitDir gets a trailing backslash added to the unit answer.
        Assert.Equal({"ZATU", name, folder, unit & "\"}, {seen.sLayer, seen.sDatFName, seen.sDatFPath, gsUnitDir})
    End Sub

    <Fact>
    Public Sub Ddbarea_NonNumericAnswerFailsWithItsMessageAndNoDialog()
        Dim script = New FormScript().Answer("OK")
        ' "x" fails as a number, so only the message box appears. Run's check that every step was
        ' taken shows no dialog step is expected.
        Ddbarea("0 x", script)
        Assert.Equal({"ﾃﾞｰﾀの設定に失敗しました。"}, script.Messages)
    End Sub

    <Fact>
    Public Sub Dialog_SelectsTheLayerAndListsThePointsOfTheNamedFile()
        Dim layers, listed As String(), selected As String
        Ddbarea(Answers(), New FormScript().Act(Of AreaBundry)(
            Sub(f)
                layers = f.nLayer.Items.Cast(Of String)().ToArray()
                selected = f.nLayer.Text
                listed = Rows(f)
                f.Cancel.PerformClick()
            End Sub))
        Assert.Equal({"0", "ZATU", "A", "B", "C"}, layers)
        Assert.Equal("ZATU", selected)
        Assert.Equal({"1,0,0,1", "2,10,0,2", "3,10,5,3"}, listed)
    End Sub

    <Theory>
    <InlineData("C:\data\none.csv", "境界線ﾃﾞｰﾀﾌｧｲﾙ C:\data\none.csv が見つかりません。")>
    <InlineData("C:\data\two.csv", "境界作成用のﾃﾞｰﾀﾌｧｲﾙが少なすぎます。最低3ﾃﾞｰﾀ必要です。")>
    Public Sub Dialog_ReportsAMissingFileOrTooFewPoints(dataFile As String, message As String)
        Dim listed As String()
        ' The Answer step comes before the dialog step because the message box appears while the
        ' dialog is still opening. The list then stays empty.
        Dim script = New FormScript().Answer("OK").Act(Of AreaBundry)(
            Sub(f)
                listed = Rows(f)
                f.Cancel.PerformClick()
            End Sub)
        Ddbarea(Answers("0 1 1 2 0 4 12", dataFile), script)
        Assert.Equal({message}, script.Messages)
        Assert.Empty(listed)
    End Sub

    <Theory>
    <InlineData("0 1 2 2 0", "1,7,8,9|2,4,5,6|3,1,2,3|4,0,0,0")>
    <InlineData("0 1 3 1 0", "1,2,4,5|2,3,1,2|3,4,0,0")>
    <InlineData("0 1 2 2 1", "1,7,8,0|2,4,5,0|3,1,2,0|4,0,0,0")>
    <InlineData("1 1 2 2 0", "1,7,8,0|2,4,5,0|3,1,2,0|4,0,0,0")>
    Public Sub TypedFileName_IsReadFromTheStartRowAndColumn_WithZOrNot(numbers As String, expected As String)
        WriteCsv("other", "a,b,c,d", "1,7,8,9", "2,4,5,6", "3,1,2,3", "4,0,0,0")
        Dim listed As String()
        ' The data answer is only the folder C:\data. The first step types other.csv, and the
        ' second step sees that typed name already read into the list.
        Ddbarea(Answers(numbers & " 4 12", "C:\data"), New FormScript().
            Act(Of AreaBundry)(Sub(f) f.cmbDatFname.Text = "C:\data\other.csv").
            Act(Of AreaBundry)(
            Sub(f)
                listed = Rows(f)
                f.Cancel.PerformClick()
            End Sub))
        ' For "0 1 3 1 0", reading starts at row 3 ("2,4,5,6") and column 1, so X=2, Y=4, Z=5. The
        ' first listed number is a running count (1, 2, 3), not a value from the file. With Z-to-0
        ' set, or type 1, Z is shown as 0.
        Assert.Equal(expected.Split("|"c), listed)
    End Sub

    <Fact>
    Public Sub Browse_CancelledKeepsTheTypedFileAndItsPoints()
        Dim typed As String, listed As String()
        Ddbarea(Answers(), New FormScript().
            Act(Of AreaBundry)(Sub(f) f.cmdRefDatfile.PerformClick()).
            CancelFileDialog().
            Act(Of AreaBundry)(
            Sub(f)
                typed = f.cmbDatFname.Text
                listed = Rows(f)
                f.Cancel.PerformClick()
            End Sub))
        Assert.Equal("C:\data\pts.csv", typed)
        Assert.Equal({"1,0,0,1", "2,10,0,2", "3,10,5,3"}, listed)
    End Sub

    <Fact>
    Public Sub Settings_OkReadsTheFileAgain_EvenAfterAStartRowPastItsEnd_CancelPutsTheSettingsBack()
        Dim pastEnd, afterOk, afterCancel As String(), kept, restored As AD_Type
        Ddbarea(Answers(), New FormScript().
            Act(Of AreaBundry)(Sub(f) f.cmdSetting.PerformClick()).
            Act(Of AreaBundrySet)(
            Sub(s)
                ' Start row 20 lies past the five-line file. OK then gives an empty list with no
                ' message box.
                s.txtStartGyo.Value = 20
                s.OK.PerformClick()
            End Sub).
            Act(Of AreaBundry)(
            Sub(f)
                pastEnd = Rows(f)
                f.cmdSetting.PerformClick()
            End Sub).
            Act(Of AreaBundrySet)(
            Sub(s)
                ' With row 1 and column 1, the header "No,X,Y,Z" becomes point 1 at (0,0). The row
                ' "1,0,0,1" then gives X=1 and Y=0, and Z-to-0 zeroes every Z.
                s.txtStartGyo.Value = 1
                s.txtStartRetsu.Value = 1
                s.chkZdata0.Checked = True
                s.OK.PerformClick()
            End Sub).
            Act(Of AreaBundry)(
            Sub(f)
                afterOk = Rows(f)
                kept = Current
                f.cmdSetting.PerformClick()
            End Sub).
            Act(Of AreaBundrySet)(
            Sub(s)
                ' These changes are cancelled, so both the list and Current must come back as they
                ' were after the last OK.
                s.optType2.Checked = True
                s.txtStartGyo.Value = 3
                s.Cancel.PerformClick()
            End Sub).
            Act(Of AreaBundry)(
            Sub(f)
                afterCancel = Rows(f)
                restored = Current
                f.Cancel.PerformClick()
            End Sub))
        Assert.Empty(pastEnd)
        Assert.Equal({"1,0,0,0", "2,1,0,0", "3,2,10,0", "4,3,10,0"}, afterOk)
        Assert.Equal({1S, 1S, 1S}, {kept.nStartGyo, kept.nStartRetsu, kept.nZdata0})
        Assert.Equal(afterOk, afterCancel)
        Assert.Equal(kept, restored)
    End Sub

    <Theory>
    <InlineData(0, 0, "Line ZATU open (0,0,1) (10,0,2)|Line ZATU open (10,0,2) (10,5,3)")>
    <InlineData(0, 1, "Line ZATU open (0,0,1) (10,0,2)|Line ZATU open (10,0,2) (10,5,3)|Line ZATU open (10,5,3) (0,0,1)")>
    <InlineData(1, 0, "Polyline ZATU open (0,0,0) (10,0,0) (10,5,0)")>
    <InlineData(1, 1, "Polyline ZATU closed (0,0,0) (10,0,0) (10,5,0)")>
    <InlineData(2, 0, "Polyline3d ZATU open (0,0,1) (10,0,2) (10,5,3)")>
    <InlineData(2, 1, "Polyline3d ZATU closed (0,0,1) (10,0,2) (10,5,3)")>
    Public Sub Ok_AfterYes_SavesTheSettingsAndDrawsOnTheChosenLayer(type As Integer, close As Integer, drawing As String)
        ' Pressing OK asks for confirmation, and "Yes" lets the drawing go ahead.
        Dim script = New FormScript().Act(Of AreaBundry)(Sub(f) f.OK.PerformClick()).Answer("Yes")
        Dim printed = Ddbarea(Answers(type & " " & close & " 2 2 0 4 12"), script)
        Assert.Equal({"現在の設定で境界線を作図してもよろしいですか？"}, script.Messages)
        ' The layer switches to ZATU. Type 0 draws separate Z-carrying lines, with a closing
        ' segment when close is 1. Type 1 draws a flat polyline, and type 2 draws a 3D one.
        Assert.Equal("Current layer: ZATU|" & drawing & "|", printed)
        ' Ddbarea.tmp in the unit folder holds nine lines: the seven numbers, the layer and the
        ' full data file path.
        Assert.Equal({CStr(type), CStr(close), "2", "2", "0", "4", "12", "ZATU", "C:\data\pts.csv"}, File.ReadAllLines(Path.Combine(unit, "Ddbarea.tmp")))
        ' Both system variables read 2 once the command has finished.
        Assert.Equal({2S, 2S}, {GrxCAD.ApplicationServices.Application.GetSystemVariable("OSNAPCOORD"), GrxCAD.ApplicationServices.Application.GetSystemVariable("PLINETYPE")})
    End Sub

    <Theory>
    <InlineData("", "境界作成用のﾃﾞｰﾀﾌｧｲﾙが選択されていません。")>
    <InlineData("C:\data\none.csv", "境界線ﾃﾞｰﾀﾌｧｲﾙ C:\data\none.csv が見つかりません。")>
    <InlineData("C:\data\words.csv", "境界作成用のﾃﾞｰﾀがありません。")>
    <InlineData("C:\data\two.csv", "境界作成用のﾃﾞｰﾀが少なすぎます。最低3ﾃﾞｰﾀ必要です。")>
    Public Sub Ok_ChecksTheInputAndDrawsNothingOnAFault(dataFile As String, message As String)
        ' This file has no numeric rows, which gives the no-data message rather than the too-few
        ' message.
        WriteCsv("words", "no data here")
        Dim script = New FormScript().Act(Of AreaBundry)(
            Sub(f)
                f.cmbDatFname.Text = dataFile
                f.OK.PerformClick()
            End Sub).Answer("OK").Act(Of AreaBundry)(Sub(f) f.Cancel.PerformClick())
        Dim printed = Ddbarea(Answers("0 1 1 2 0 4 12", "C:\data"), script)
        Assert.Equal({message}, script.Messages)
        ' The layer stays 0 and nothing is drawn.
        Assert.Equal("Current layer: 0|", printed)
    End Sub

    <Fact>
    Public Sub Cancel_AfterNo_ClosesTheDialogAndDrawsNothing()
        ' Answering "No" keeps the dialog open, so Cancel must close it.
        Dim script = New FormScript().Act(Of AreaBundry)(Sub(f) f.OK.PerformClick()).Answer("No").Act(Of AreaBundry)(Sub(f) f.Cancel.PerformClick())
        Dim printed = Ddbarea(Answers(), script)
        Assert.Equal("Current layer: 0|", printed)
        ' Declining also writes no settings file.
        Assert.False(File.Exists(Path.Combine(unit, "Ddbarea.tmp")))
    End Sub
End Class
