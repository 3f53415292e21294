''' <summary>
''' プログラム共通の定数
''' </summary>
Public Module modMain

    ' The program's title: the form's caption, the dialogs' caption and the shortcut's name.
    Public Const ProgTitle As String = "SendToPath"

End Module
