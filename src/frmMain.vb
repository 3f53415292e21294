' Runs as a small helper started from the Explorer SendTo menu. With no arguments it offers to put
' a shortcut to itself in the user's SendTo folder. With arguments it shows a popup menu at the
' mouse pointer instead of a visible window. Each menu handler rebuilds the path list from the
' command line, may expand folders through the recursive GetFileList, sorts the list, may add a
' tab-separated column (timestamp, size, line count or encoding name from NonCodeNet), and puts
' the lines on the clipboard. Every branch ends the process with End, so nothing is kept between
' runs, and handler failures go to SystemError before exit.
Imports System.IO
Imports IWshRuntimeLibrary

Public Class frmMain

    ''' <summary>
    ''' Args(0) is the executable path, so UBound &gt;= 1 means paths were passed; in that popup
    ''' mode, losing activation ends the process so the invisible host form cannot stay running once
    ''' the user moves away.
    ''' </summary>
    Private Sub frmMain_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Dim Args() As String = Environment.GetCommandLineArgs()
        If UBound(Args) >= 1 Then
            End
        End If
    End Sub

    ''' <summary>
    ''' 起動時初期化
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = ProgTitle
        ' The form only hosts the popup menu, so it is kept as small as possible rather than shown
        ' as a real window.
        Me.Width = 0
        Me.Height = 0
        Me.WindowState = FormWindowState.Normal

        Dim Args() As String = Environment.GetCommandLineArgs()
        ' At least one argument after the executable path selects popup mode, and both the form
        ' and the menu are placed at the current cursor position.
        If UBound(Args) >= 1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = MousePosition.X
            Me.Top = MousePosition.Y
            mnuPopup.Show(MousePosition)
        Else
            ' No arguments means the program was started directly, so this run only installs the
            ' SendTo shortcut and then exits.
            Me.StartPosition = FormStartPosition.CenterScreen

            Dim ans As DialogResult
            ans = MessageBox.Show("送るメニュー(SendTo)にショートカットを作成します。宜しいですか？", _
                                  ProgTitle, _
                         MessageBoxButtons.YesNo, _
                         MessageBoxIcon.Question, _
                         MessageBoxDefaultButton.Button2)
            ' No ends the process at once; because Button2 (No) is the default, pressing Enter
            ' does the same.
            If ans = DialogResult.No Then
                End
            End If

            Dim sendToPath As String
            ' Per-user SendTo folder; the .lnk named after the program title placed here becomes
            ' the entry in that menu.
            sendToPath = System.Environment.GetFolderPath(Environment.SpecialFolder.SendTo)

            'Shellオブジェクトを作成
            Dim shell As New WshShellClass
            'ショートカットを作成するオブジェクトを取得する
            Dim shortcut As WshShortcut = shell.CreateShortcut(sendToPath & "\" & ProgTitle & ".lnk")

            Dim strPath As String
            ' The shortcut points back at this executable, so choosing it from SendTo relaunches
            ' the program with the selected paths as arguments, which leads into the popup branch
            ' above.
            strPath = Application.ExecutablePath

            '作成するショートカットのリンク先を指定する
            shortcut.TargetPath = strPath
            'アイコンを設定する
            shortcut.IconLocation = Application.ExecutablePath & ",0"
            '説明を設定する
            shortcut.Description = "ファイルの情報をクリップボードにコピーするプログラムです"
            '実行時のカレントデレクトリを設定する
            shortcut.WorkingDirectory = System.AppDomain.CurrentDomain.BaseDirectory

            'ショートカットを作成する
            shortcut.Save()

            ' End follows so the installer run never leaves the zero-sized form open.
            MessageBox.Show("送るメニュー(SendTo)にショートカットを作成しました。　　", ProgTitle)
            End
        End If

    End Sub

    ''' <summary>
    ''' Copies only the selected paths themselves, without expanding folders, one per line in sorted
    ''' order.
    ''' </summary>
    Private Sub mnuSelNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelNon.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try

            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            ' Index 0 is the executable path, so copying starts at 1; each ReDim Preserve grows
            ' the array by one from UBound -1 of the empty array, e.g. arguments exe, b, a give
            ' Args2 = {b, a}.
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            ' Default string sort, so {b, a} becomes {a, b}.
            Array.Sort(Args2)

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            ' flag puts a line break before every entry except the first, so {a, b} becomes a,
            ' newline, b with no trailing newline.
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            ' Reports the failure with this method's namespace-qualified name, e.g. ending in
            ' frmMain.mnuSelNon_Click; the End below runs either way, so the program exits after
            ' the dialog.
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub

    ''' <summary>
    ''' Like mnuSelNon_Click, but each folder argument is followed by every file and subfolder below
    ''' it, all sorted together.
    ''' </summary>
    Private Sub mnuAllNon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllNon.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try

            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            ' The For limit is evaluated once, so only the original arguments are tested; entries
            ' GetFileList appends to Args2 are not visited again, which it does not need since it
            ' already recurses. Duplicates are kept, e.g. selecting a folder and a file inside it
            ' lists that file twice.
            For i = 0 To UBound(Args2)
                If Directory.Exists(Args2(i)) = True Then
                    GetFileList(Args2(i), Args2)
                End If
            Next i

            ' Sorting after expansion means the order GetFileList produced does not matter.
            Array.Sort(Args2)

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub
    ''' <summary>
    ''' Lists the expanded paths with their last-write time in a tab-separated second column.
    ''' </summary>
    Private Sub mnuAllDtm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllDtm.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try

            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            For i = 0 To UBound(Args2)
                If Directory.Exists(Args2(i)) = True Then
                    GetFileList(Args2(i), Args2)
                End If
            Next i

            Array.Sort(Args2)

            For i = 0 To UBound(Args2)
                ' FileInfo is built for every entry, but its timestamp is read only for existing
                ' files; folders and missing paths get an empty column, so their line ends with a
                ' tab.
                Dim f1 As New System.IO.FileInfo(Args2(i))
                Dim temp As String
                temp = ""
                If File.Exists(Args2(i)) = True Then
                    ' Local time with 24-hour clock; the slash in a custom format is the date
                    ' separator placeholder, so it follows the current culture's separator.
                    temp = f1.LastWriteTime.ToString("yyyy/MM/dd HH:mm:ss")
                End If
                Args2(i) = Args2(i) & vbTab & temp
            Next

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub
    ''' <summary>
    ''' Same as the timestamp handler, but the second column is the file length in bytes.
    ''' </summary>
    Private Sub mnuAllSiz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllSiz.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try


            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            For i = 0 To UBound(Args2)
                If Directory.Exists(Args2(i)) = True Then
                    GetFileList(Args2(i), Args2)
                End If
            Next i

            Array.Sort(Args2)

            For i = 0 To UBound(Args2)
                Dim f1 As New System.IO.FileInfo(Args2(i))
                Dim temp As String
                temp = ""
                If File.Exists(Args2(i)) = True Then
                    ' Length is a Long turned into its decimal text by the String assignment, e.g.
                    ' 1536; folders keep an empty column.
                    temp = f1.Length
                End If
                Args2(i) = Args2(i) & vbTab & temp
            Next

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub

    ''' <summary>
    ''' Adds a line count per file, reading each file as text in an encoding chosen from its leading
    ''' bytes.
    ''' </summary>
    Private Sub mnuAllLin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllLin.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try


            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            For i = 0 To UBound(Args2)
                If Directory.Exists(Args2(i)) = True Then
                    GetFileList(Args2(i), Args2)
                End If
            Next i

            Array.Sort(Args2)

            Dim c As New NonCodeNet.NonCodeClass
            For i = 0 To UBound(Args2)
                Dim temp As String
                Dim CodeName As String
                temp = ""
                CodeName = ""
                If File.Exists(Args2(i)) = True Then

                    '文字コード判定
                    Dim infs As System.IO.Stream = Nothing
                    Dim inbr As System.IO.BinaryReader = Nothing
                    Dim sr As System.IO.StreamReader = Nothing
                    Try
                        infs = System.IO.File.Open(Args2(i), IO.FileMode.Open, IO.FileAccess.Read)
                        inbr = New System.IO.BinaryReader(infs)
                        ' At most 100004 bytes are sampled: a 500-byte file is read whole, a
                        ' larger one only up to that length; the Long length goes into the Integer
                        ' only when it is smaller than 100004.
                        Dim ReadLength As Integer = 100004
                        If ReadLength > infs.Length Then
                            ReadLength = infs.Length
                        End If
                        Dim FileBin() As Byte
                        FileBin = inbr.ReadBytes(ReadLength)

                        CodeName = c.GetCodeName(FileBin, True)

                        ' The detection streams are closed and set to Nothing before the file is
                        ' reopened as text, so it is not held open twice and the Finally block
                        ' does not close them again.
                        If Not inbr Is Nothing Then
                            inbr.Close()
                            inbr = Nothing
                        End If
                        If Not infs Is Nothing Then
                            infs.Close()
                            infs = Nothing
                        End If

                        ' Only these six returned names open a reader; any other result leaves sr
                        ' as Nothing and the count column empty.
                        Select Case CodeName
                            Case "SJIS"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("SHIFT-JIS"))
                            Case "JIS"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("ISO-2022-JP"))
                            Case "EUC"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("EUC-JP"))
                            Case "UNICODE"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("UNICODE"))
                            Case "UTF7"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("UTF-7"))
                            Case "UTF8"
                                sr = New System.IO.StreamReader(Args2(i), System.Text.Encoding.GetEncoding("UTF-8"))
                        End Select
                        If Not sr Is Nothing Then
                            Dim l As String
                            ' Val("") is 0, so the first line makes temp 1 and each further line
                            ' adds one; a final line break does not yield an extra line, so
                            ' "a\nb\n" and "a\nb" both count 2, and an empty file leaves the
                            ' column empty rather than 0.
                            Do
                                l = sr.ReadLine()
                                If Not l Is Nothing Then
                                    temp = Val(temp) + 1
                                End If
                            Loop Until l Is Nothing
                        End If
                    Catch ex As System.Exception
                        'サイズだけならエラっても無視
                    Finally
                        ' Errors on one file are swallowed by the Catch above so the rest are
                        ' still listed; whatever temp held at that point is written for this file.
                        If Not sr Is Nothing Then
                            sr.Close()
                        End If
                        If Not inbr Is Nothing Then
                            inbr.Close()
                        End If
                        If Not infs Is Nothing Then
                            infs.Close()
                        End If
                    End Try
                End If
                ' Folders and missing paths reach here with an empty count.
                Args2(i) = Args2(i) & vbTab & temp
            Next

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub
    ''' <summary>
    ''' Lists each file with the encoding name returned by GetCodeName, using the same 100004-byte
    ''' sample as the line-count handler.
    ''' </summary>
    Private Sub mnuAllCod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAllCod.Click

        Dim strCallFunc As String           '関数名
        Dim strCallProc As String           'プロシージャ（サブルーチン）名

        ' スタックトレースオブジェクトのインスタンスを生成
        Dim objStackTrace As StackTrace = New StackTrace(False)
        ' 関数名を取得
        strCallFunc = objStackTrace.GetFrame(0).GetMethod().ReflectedType.FullName
        ' プロシージャ（サブルーチン）名を取得
        strCallProc = objStackTrace.GetFrame(0).GetMethod().Name

        Try


            Dim flag As Boolean
            Dim Args2() As String
            Args2 = New String() {}
            Dim Args() As String = Environment.GetCommandLineArgs()
            Dim i As Integer
            For i = 1 To UBound(Args)
                ReDim Preserve Args2(UBound(Args2) + 1)
                Args2(UBound(Args2)) = Args(i)
            Next i

            For i = 0 To UBound(Args2)
                If Directory.Exists(Args2(i)) = True Then
                    GetFileList(Args2(i), Args2)
                End If
            Next i

            Array.Sort(Args2)

            Dim c As New NonCodeNet.NonCodeClass
            For i = 0 To UBound(Args2)
                Dim CodeName As String
                CodeName = ""
                If File.Exists(Args2(i)) = True Then

                    '文字コード判定
                    Dim infs As System.IO.Stream = Nothing
                    Dim inbr As System.IO.BinaryReader = Nothing
                    Try
                        infs = System.IO.File.Open(Args2(i), IO.FileMode.Open, IO.FileAccess.Read)
                        inbr = New System.IO.BinaryReader(infs)
                        Dim ReadLength As Integer = 100004
                        If ReadLength > infs.Length Then
                            ReadLength = infs.Length
                        End If
                        Dim FileBin() As Byte
                        FileBin = inbr.ReadBytes(ReadLength)

                        CodeName = c.GetCodeName(FileBin, True)
                    Catch ex As System.Exception
                        'サイズだけならエラっても無視
                    Finally
                        If Not inbr Is Nothing Then
                            inbr.Close()
                        End If
                        If Not infs Is Nothing Then
                            infs.Close()
                        End If
                    End Try
                End If
                ' The name is written as returned; folders, missing paths and files that fail to
                ' open get an empty column.
                Args2(i) = Args2(i) & vbTab & CodeName
            Next

            Dim sw As New System.Text.StringBuilder("")
            flag = False
            Dim p As String
            For Each p In Args2
                If flag Then
                    sw.AppendLine("")
                End If
                sw.Append(p)
                flag = True
            Next
            Clipboard.SetText(sw.ToString())
        Catch ex As System.Exception
            Call SystemError(strCallFunc & "." & strCallProc, ex)
        End Try

        End

    End Sub

    ''' <summary>
    ''' Ends the process without touching the clipboard.
    ''' </summary>
    Private Sub mnuCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCancel.Click
        End
    End Sub


    ''' <summary>
    ''' Appends to flist the full path of every file in ipath, then for each subfolder its own path
    ''' followed by everything beneath it. An empty folder adds nothing, and nothing is sorted here
    ''' because callers sort afterwards. Any exception, such as a folder that cannot be listed, is
    ''' rethrown, so one such folder stops the calling handler's whole copy and shows the error
    ''' dialog instead.
    ''' </summary>
    Public Sub GetFileList(ByVal ipath As String, ByRef flist As String())
        Try
            Dim di As New System.IO.DirectoryInfo(ipath)
            Dim fi As System.IO.FileInfo()           'ファイルインフォ
            Dim diArray As System.IO.DirectoryInfo() 'フォルダインフォ

            Dim ii As Integer                        '工程管理
            Dim jj As Integer                        '工程管理
            Dim kk As Integer                        '工程管理

            Dim subDirArray As String()

            fi = di.GetFiles()

            ' UBound of an empty array is -1, so a folder without files skips this loop.
            For ii = 0 To UBound(fi)
                ReDim Preserve flist(UBound(flist) + 1)
                flist(UBound(flist)) = fi(ii).FullName
            Next

            diArray = di.GetDirectories()             'そのフォルダにあるすべてのサブフォルダを取得する

            For jj = 0 To UBound(diArray)
                ReDim Preserve flist(UBound(flist) + 1)
                flist(UBound(flist)) = diArray(jj).FullName

                subDirArray = New String() {}
                ' The child call starts from an empty array so its results can be appended right
                ' after the subfolder's own entry.
                Call GetFileList(diArray(jj).FullName, subDirArray)         '関数を再帰呼び出し
                For kk = 0 To UBound(subDirArray)
                    ReDim Preserve flist(UBound(flist) + 1)
                    flist(UBound(flist)) = subDirArray(kk)
                Next
            Next

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' システムエラー失敗時のエラーメッセージ表示
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception)

        ' Puts the calling method's qualified name on its own line above the exception text;
        ' callers end the process after this, so it is the last thing the user sees.
        MessageBox.Show("＜システムエラー＞" & vbCrLf &
                         funcnm & "  " & vbCrLf & vbCrLf &
                         ex.Message, ProgTitle, _
                         MessageBoxButtons.OK, _
                         MessageBoxIcon.Error)

    End Sub

End Class
