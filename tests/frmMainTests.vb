''' <summary>
''' Runs the program as Send To does, on the display that .ci/run starts, and reads what each job
''' hands to the clipboard from mono's trace. All tests are in this one class, so they run one at
''' a time on the one display and keyboard.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    Private Shared ReadOnly ExePath As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "src", "bin", "Debug", "net48", "SendToPath.exe"))
    Private Const Japanese As String = "日本語のテキストです。" & vbCrLf & "二行目も少しあります。漢字とかなカナ。" & vbCrLf & "三行目"

    Private mTemp As String

    Public Sub New()
        mTemp = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(mTemp, "sub"))
        Directory.CreateDirectory(Path.Combine(mTemp, "jp"))
        File.WriteAllText(T("a.txt"), "a")
        File.WriteAllText(T("b.txt"), "bb" & vbLf)
        File.WriteAllText(T("sub/c.txt"), "ccccc")
        For Each f As String In New String() {"a.txt", "b.txt", "sub/c.txt"}
            File.SetLastWriteTime(T(f), New DateTime(2020, 1, 2, 3, 4, 5))
        Next

        ' One short Japanese text of three lines in a few encodings.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        File.WriteAllBytes(T("jp/sj.txt"), Encoding.GetEncoding("shift_jis").GetBytes(Japanese))
        File.WriteAllBytes(T("jp/euc.txt"), Encoding.GetEncoding("euc-jp").GetBytes(Japanese))
        File.WriteAllText(T("jp/u8.txt"), Japanese, New UTF8Encoding(False))
        File.WriteAllText(T("jp/u16.txt"), Japanese, Encoding.Unicode)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(mTemp, True)
    End Sub

    ' The full path of an item in the test's folder.
    Private Function T(ByVal name As String) As String
        Return Path.Combine(mTemp, name)
    End Function

    ' Runs xdotool and waits for it, 20 seconds at the most.
    Private Sub Xdo(ByVal args As String)
        Dim p As Process = Process.Start("xdotool", args)
        If Not p.WaitForExit(20000) Then
            p.Kill()
            Assert.Fail("xdotool " & args & " did not end")
        End If
    End Sub

    ''' <summary>
    ''' Starts the program in the test's folder with the mouse at (200, 200), does each xdotool step
    ''' once a SendToPath window is up, and gives back the text handed to the clipboard, or Nothing.
    ''' It runs without root's right to read every folder, as a plain user would.
    ''' </summary>
    Private Function RunProgram(ByVal items As String(), ByVal ParamArray steps As String()) As String
        Dim psi As New ProcessStartInfo("setpriv")
        For Each a As String In New String() {"--bounding-set", "-dac_override,-dac_read_search", "mono", "--trace=M:System.Windows.Forms.Clipboard:SetText", ExePath}
            psi.ArgumentList.Add(a)
        Next
        For Each a As String In items
            psi.ArgumentList.Add(a)
        Next
        psi.WorkingDirectory = mTemp
        psi.RedirectStandardOutput = True

        Xdo("mousemove 200 200")
        Dim p As Process = Process.Start(psi)
        Dim output As Task(Of String) = p.StandardOutput.ReadToEndAsync()
        For Each s As String In steps
            ' A window that is closing may still be found, so each step waits a moment first.
            Thread.Sleep(1000)
            Xdo("search --sync --onlyvisible --name ^SendToPath$")
            Thread.Sleep(1000)
            Xdo(s)
        Next
        If Not p.WaitForExit(20000) Then
            p.Kill()
            Assert.Fail("the program did not end; it printed:" & vbLf & output.Result)
        End If

        ' ENTER: System.Windows.Forms.Clipboard:SetText (string)([STRING:0x...:TEXT]) then LEAVE.
        Const Enter As String = "Clipboard:SetText (string)([STRING:"
        Dim text As String = output.Result
        Dim start As Integer = text.IndexOf(Enter)
        If start < 0 Then
            Return Nothing
        End If
        start = text.IndexOf(":", start + Enter.Length) + 1
        Dim leave As Integer = text.IndexOf("LEAVE: System.Windows.Forms.Clipboard:SetText")
        Return text.Substring(start, text.LastIndexOf("])", leave) - start)
    End Function

    <Fact>
    Public Sub PopupOpensAtTheMouse()
        ' The first item lies just below and right of the mouse; a click anywhere else ends.
        Assert.Equal(T("a.txt"), RunProgram({T("a.txt")}, "mousemove 240 210 click 1"))
    End Sub

    <Fact>
    Public Sub SelNonCopiesTheSentItemsSorted()
        Assert.Equal(T("a.txt") & vbLf & T("b.txt") & vbLf & T("sub"),
                     RunProgram({T("b.txt"), T("sub"), T("a.txt")}, "key Down Return"))
    End Sub

    <Fact>
    Public Sub AllNonAddsEverythingUnderTheSentFolders()
        Assert.Equal(T("b.txt") & vbLf & T("sub") & vbLf & T("sub/c.txt"),
                     RunProgram({T("sub"), T("b.txt")}, "key Down Down Return"))
    End Sub

    <Fact>
    Public Sub AllDtmAddsTheLastWriteTime()
        Assert.Equal(T("a.txt") & vbTab & "2020/01/02 03:04:05" & vbLf & T("sub") & vbTab & vbLf & T("sub/c.txt") & vbTab & "2020/01/02 03:04:05",
                     RunProgram({T("sub"), T("a.txt")}, "key Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub AllSizAddsTheSize()
        Assert.Equal(T("b.txt") & vbTab & "3" & vbLf & T("sub") & vbTab & vbLf & T("sub/c.txt") & vbTab & "5",
                     RunProgram({T("sub"), T("b.txt")}, "key Down Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub AllCodAddsTheCodeName()
        Assert.Equal(T("jp") & vbTab & vbLf & T("jp/euc.txt") & vbTab & "EUC" & vbLf & T("jp/sj.txt") & vbTab & "SJIS" & vbLf &
                     T("jp/u16.txt") & vbTab & "UNICODE" & vbLf & T("jp/u8.txt") & vbTab & "UTF8",
                     RunProgram({T("jp")}, "key Down Down Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub AllLinCountsTheLinesInTheirOwnEncoding()
        Assert.Equal(T("jp") & vbTab & vbLf & T("jp/euc.txt") & vbTab & "3" & vbLf & T("jp/sj.txt") & vbTab & "3" & vbLf &
                     T("jp/u16.txt") & vbTab & "3" & vbLf & T("jp/u8.txt") & vbTab & "3",
                     RunProgram({T("jp")}, "key Down Down Down Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub CancelCopiesNothing()
        Assert.Null(RunProgram({T("a.txt")}, "key Down Down Down Down Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub ClickingAwayCopiesNothing()
        Assert.Null(RunProgram({T("a.txt")}, "mousemove 800 700 click 1"))
    End Sub

    <Fact>
    Public Sub SetupYesWritesTheShortcut()
        Assert.Null(RunProgram({}, "key shift+Tab Return", "key Return"))
        Assert.Equal("TargetPath=" & ExePath & vbLf &
                     "IconLocation=" & ExePath & ",0" & vbLf &
                     "Description=ファイルの情報をクリップボードにコピーするプログラムです" & vbLf &
                     "WorkingDirectory=" & Path.GetDirectoryName(ExePath) & "/" & vbLf,
                     File.ReadAllText(T("\SendToPath.lnk")))
    End Sub

    <Fact>
    Public Sub SetupNoWritesNothing()
        Assert.Null(RunProgram({}, "key Return"))
        Assert.False(File.Exists(T("\SendToPath.lnk")))
    End Sub

    <Fact>
    Public Sub EmptyFileAndMissingPathGetAnEmptyLineCount()
        File.WriteAllText(T("empty.txt"), "")
        Assert.Equal(T("empty.txt") & vbTab & vbLf & T("missing.txt") & vbTab,
                     RunProgram({T("missing.txt"), T("empty.txt")}, "key Down Down Down Down Down Down Return"))
    End Sub

    <Fact>
    Public Sub UnreadableFolderShowsTheErrorAndCopiesNothing()
        ' The second step answers the error dialog; without the dialog no window would come.
        Directory.CreateDirectory(T("sub/locked"))
        File.SetUnixFileMode(T("sub/locked"), UnixFileMode.None)
        Assert.Null(RunProgram({T("sub")}, "key Down Down Return", "key Return"))
    End Sub

End Class
