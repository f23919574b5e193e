''' <summary>
''' Serializes an object with BinaryFormatter into a file in the application's startup folder, and
''' reads it back the same way. OpenObject returns Nothing when that file does not exist, so callers
''' must handle a missing save, and the saved object must be serializable.
''' </summary>
Public Module FileRAM

    Public Sub SaveObject(ByVal filename As String, ByVal obj As Object)

        Dim fs As New IO.FileStream(Application.StartupPath & "\" & filename, IO.FileMode.OpenOrCreate)
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

        bf.Serialize(fs, obj)
        fs.Close()

    End Sub

    Public Function OpenObject(ByVal filename As String) As Object

        If IO.File.Exists(Application.StartupPath & "\" & filename) = True Then

            ' The file is closed even when it cannot be read.
            Using fs As New IO.FileStream(Application.StartupPath & "\" & filename, IO.FileMode.OpenOrCreate)
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

                OpenObject = bf.Deserialize(fs)
            End Using

        Else

            OpenObject = Nothing

        End If

    End Function

End Module
