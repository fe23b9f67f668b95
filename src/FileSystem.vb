Imports System.IO

Module FileSystem

    ''' <summary>
    ''' Lists the files in dir that match fileFilter, without looking in subfolders. It returns
    ''' Nothing when dir does not exist or any exception is thrown.
    ''' </summary>
    Public Function getAllFilesFromDir(ByVal dir As String, ByVal fileFilter As String, ByVal fileNameOnly As Boolean) As Array

        Dim strCheck As String = Nothing
        Dim sDir As String()

        Try
            If Directory.Exists(dir) Then
                sDir = Directory.GetFiles(dir, fileFilter, SearchOption.TopDirectoryOnly)
                If fileNameOnly Then
                    ' An upper bound greater than 0 means two or more files. Exactly one file goes
                    ' to the last branch, and no files returns the empty array.
                    If sDir.GetUpperBound(0) > 0 Then
                        For Each file As String In sDir
                            Dim parsed_dirs As String = Right(file, file.Length - (InStrRev(file, "\")))
                            strCheck &= parsed_dirs & vbNewLine
                        Next
                        ' Removes the final newline so that Split on the next line does not
                        ' produce an empty last element.
                        strCheck = Left(strCheck, strCheck.Length - vbNewLine.Length)
                    ElseIf sDir.Length = 0 Then
                        Return sDir
                    Else
                        strCheck = Right(sDir(0), sDir(0).Length - (InStrRev(sDir(0), "\")))
                    End If
                    Return Split(strCheck, vbNewLine)
                Else
                    Return sDir
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function isFileExist(ByVal file_name As String) As Boolean
        If File.Exists(file_name) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function isDirExist(ByVal dir_name As String) As Boolean
        If Directory.Exists(dir_name) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Treats the argument as a file path: it drops everything after the last backslash, then
    ''' creates each missing level in turn. For "C:\x\y\f.txt" it checks "C:\", then "C:\x\", then
    ''' "C:\x\y\".
    ''' </summary>
    Public Function makeDirectory(ByVal directory_path As String) As Boolean
        Dim strCheck As String = Nothing
        directory_path = Left(directory_path, InStrRev(directory_path, "\"))
        Dim dir As String() = Split(directory_path, "\")
        If IsArray(dir) Then
            For Each part As String In dir
                ' In Visual Basic, a string compared with Nothing is compared with "", so empty
                ' segments from doubled or trailing backslashes are skipped.
                If Not part = Nothing Then
                    strCheck &= part & "\"
                    If Not isDirExist(strCheck) Then Directory.CreateDirectory(strCheck)
                End If
            Next
        Else
            Return False
        End If
        Return True
    End Function

End Module
