' Reads and replaces blocks of lines in a plain-text config file. A block starts after a line
' naming the section and runs until a line starting with "/". Write copies the file to temp.cfg in
' the current directory and deletes the original. It then rebuilds the file from that copy with
' the new contents after the section line, and restores the copy on any failure. Read finds the
' section and joins its lines, and it also restores from a leftover temp.cfg.
Namespace ZALMETO
Public Class Cfgedit
    Public Shared Function Write(ByVal cfgpath As String, ByVal section As String, ByVal contents As String) As Boolean
        Dim wfstr, awfstr As IO.FileStream
        Dim str As String
        Try
            Try
                ' Copying without overwrite fails if temp.cfg already exists, so the method
                ' returns False before the original is deleted.
                IO.File.Copy(cfgpath, Environment.CurrentDirectory + "\temp.cfg")
                IO.File.Delete(cfgpath)
                wfstr = IO.File.Open(cfgpath, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
                awfstr = IO.File.OpenRead(Environment.CurrentDirectory + "\temp.cfg")
            Catch e As Exception
                ' Nothing has changed until the original is deleted; after that the catch below
                ' puts the backup back.
                If wfstr Is Nothing And IO.File.Exists(cfgpath) Then Return False
                Throw
            End Try

            Dim wstr As New IO.StreamWriter(wfstr)
            Dim awstr As New IO.StreamReader(awfstr)

            ' The section line must match exactly here, while Read accepts any line that starts
            ' with the section text.
            str = awstr.ReadLine
            ' ReadLine returns Nothing at end of file, which stops the copying; blank lines are copied.
            Do Until str Is Nothing Or str = section
                wstr.WriteLine(str)
                wstr.Flush()
                str = awstr.ReadLine
            Loop

            ' This keeps the section line and puts the new contents right after it.
            wstr.WriteLine(str)
            wstr.Flush()
            wstr.WriteLine(contents)
            wstr.Flush()


            ' Old block lines are skipped up to the "/" line, which the next loop copies along
            ' with everything after it. A missing section or terminator leaves str as Nothing, and
            ' the exception sends control to the restoring catch.
            str = awstr.ReadLine
            Do Until str.StartsWith("/")
                str = awstr.ReadLine
            Loop
            Do Until str Is Nothing
                wstr.WriteLine(str)
                wstr.Flush()
                str = awstr.ReadLine
            Loop

            wfstr.Close()
            awfstr.Close()
            IO.File.Delete(Environment.CurrentDirectory + "\temp.cfg")

            Return True
        Catch
            ' The streams are closed first so the files can be deleted and overwritten.
            If Not (awfstr Is Nothing) Then awfstr.Close()
            If Not (wfstr Is Nothing) Then wfstr.Close()
            If IO.File.Exists(Environment.CurrentDirectory + "\temp.cfg") Then
                If IO.File.Exists(cfgpath) Then
                    IO.File.Delete(cfgpath)
                    IO.File.Copy(Environment.CurrentDirectory + "\temp.cfg", cfgpath, True)
                    IO.File.Delete(Environment.CurrentDirectory + "\temp.cfg")
                Else
                    IO.File.Copy(Environment.CurrentDirectory + "\temp.cfg", cfgpath, True)
                    IO.File.Delete(Environment.CurrentDirectory + "\temp.cfg")
                End If
            End If
            Return False
        End Try
    End Function

    Public Shared Function Read(ByVal cfgpath As String, ByVal section As String, ByRef contents As String) As Boolean
        Dim rfstr As IO.FileStream
        Dim str As String
        Try
            ' Clearing contents first means every False return leaves it empty.
            contents = ""
            Try
                rfstr = IO.File.OpenRead(cfgpath)
            Catch e As Exception
                Return False
            End Try
            Dim rstr As New IO.StreamReader(rfstr)
            str = rstr.ReadLine
            ' Prefix matching means section "net" also stops on a line "network".
            Do Until str Is Nothing OrElse str.StartsWith(section)
                str = rstr.ReadLine
            Loop
            If str Is Nothing Then rfstr.Close() : Return False
            str = rstr.ReadLine
            ' In Visual Basic a Nothing string equals "", so end of file also ends the block.
            Do Until str = "" OrElse str.StartsWith("/")
                ' Lines are joined with no separator, so "a" and "b" give "ab".
                contents += str
                str = rstr.ReadLine
            Loop
            rfstr.Close()

            Return True
            Catch
                rfstr.Close()
                ' A temp.cfg left behind by an interrupted Write is copied back over the config
                ' file.
                If IO.File.Exists(Environment.CurrentDirectory + "\temp.cfg") Then
                    If IO.File.Exists(cfgpath) Then
                        IO.File.Delete(cfgpath)
                        IO.File.Copy(Environment.CurrentDirectory + "\temp.cfg", cfgpath, True)
                        IO.File.Delete(Environment.CurrentDirectory + "\temp.cfg")
                    Else
                        IO.File.Copy(Environment.CurrentDirectory + "\temp.cfg", cfgpath, True)
                        IO.File.Delete(Environment.CurrentDirectory + "\temp.cfg")
                    End If
                End If
                Return False
            End Try
    End Function
End Class
End Namespace
