''' <summary>
''' Shows the dialog that a file job needs and returns the chosen path, or "Cancel" when the user
''' cancels.
''' </summary>
Public Class FileAccessClass
    Public Enum FileJob
        Open
        Directory
        SaveAs
    End Enum

    ''' <summary>
    ''' For Directory, third is the folder to start in; for Open and SaveAs it is the file filter.
    ''' </summary>
    Public Shared Function FileString(ByVal job As FileJob, ByVal title As String, ByVal third As String) As String
        If job = FileJob.Directory Then
            Using FolderDialog As New FolderBrowserDialog
                FolderDialog.Description = title
                FolderDialog.SelectedPath = third
                If FolderDialog.ShowDialog() = DialogResult.OK Then Return FolderDialog.SelectedPath
            End Using
        Else
            Dim FileDialog As FileDialog
            If job = FileJob.Open Then
                FileDialog = New OpenFileDialog
            Else
                FileDialog = New SaveFileDialog
            End If
            Using FileDialog
                FileDialog.Title = title
                FileDialog.Filter = third
                If FileDialog.ShowDialog() = DialogResult.OK Then Return FileDialog.FileName
            End Using
        End If
        Return "Cancel"
    End Function
End Class
