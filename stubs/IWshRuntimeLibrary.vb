' Stand-in for the Windows Script Host's COM library (IWshRuntimeLibrary), which can't be had here.
' A shortcut is saved as a text file of Name=value lines at the path given to CreateShortcut.
Namespace IWshRuntimeLibrary

    Public Class WshShellClass

        Public Function CreateShortcut(ByVal path As String) As WshShortcut
            Return New WshShortcut(path)
        End Function

    End Class

    Public Class WshShortcut

        Private mPath As String

        Public TargetPath As String
        Public IconLocation As String
        Public Description As String
        Public WorkingDirectory As String

        Public Sub New(ByVal path As String)
            mPath = path
        End Sub

        ''' <summary>
        ''' ショートカットを保存する
        ''' </summary>
        Public Sub Save()
            Dim sw As New System.Text.StringBuilder("")
            sw.AppendLine("TargetPath=" & TargetPath)
            sw.AppendLine("IconLocation=" & IconLocation)
            sw.AppendLine("Description=" & Description)
            sw.AppendLine("WorkingDirectory=" & WorkingDirectory)
            System.IO.File.WriteAllText(mPath, sw.ToString())
        End Sub

    End Class

End Namespace
