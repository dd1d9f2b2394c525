Friend Module parametrosGlobales
    Public aElementosFiltro As New ArrayList
    Public aFicherosCopia As New ArrayList
    Public cTextoLogAnterior As String = ""

    Public Function Almacenalog(ByVal cTextoLog As String, Optional ByVal cNombreFichero As String = "log.txt") As Boolean
        If cTextoLogAnterior <> cTextoLog Then
            If System.IO.Directory.Exists("C:\depura.copias") Then
                If cTextoLog = "[BORRATODO]" Then
                    For Each foundFile As String In My.Computer.FileSystem.GetFiles( _
                                        "c:\depura.copias", _
                                        FileIO.SearchOption.SearchAllSubDirectories, _
                                        "*.*")
                        My.Computer.FileSystem.DeleteFile(foundFile)
                    Next
                Else
                    cTextoLogAnterior = cTextoLog
                    Dim oFile As System.IO.StreamWriter = System.IO.File.AppendText("c:\depura.copias\" & cNombreFichero)
                    oFile.WriteLine(cTextoLog)
                    oFile.Flush()
                    oFile.Close()
                End If
            End If
        End If

    End Function


    Public Function Recursive(ByVal sourceDir As String, ByVal fRecursive As Boolean) As ArrayList
        Dim Subfolder() As String
        Dim FileNames() As String
        Dim values As New ArrayList
        If sourceDir.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) = False Then
            sourceDir += System.IO.Path.DirectorySeparatorChar
        End If

        Almacenalog(sourceDir)

        Dim noRecursive As ArrayList = New ArrayList
        Dim fFiltrar As Boolean = False
        noRecursive.Add("TEMP")
        noRecursive.Add("EMP")


        ' Recursively walk subfolders if required
        If fRecursive Then

            Subfolder = System.IO.Directory.GetDirectories(sourceDir)

            For i As Integer = 0 To Subfolder.GetUpperBound(0)

                Dim index As Integer = Subfolder(i).LastIndexOf(System.IO.Path.DirectorySeparatorChar)
                Dim Carpeta As String = Subfolder(i).Substring(index + 1, Subfolder(i).Length - (index + 1))
                Dim nFiltro As Integer = noRecursive.IndexOf(Carpeta.ToUpper.Trim)

                fFiltrar = False
                If nFiltro > -1 Then

                    If noRecursive(nFiltro).ToString.Length = Carpeta.Trim.Length Then
                        Almacenalog("Exacto se salta: " & Carpeta)
                        fFiltrar = True
                    Else
                        Almacenalog("No es exacto: " & Carpeta)
                    End If

                End If

                If Not fFiltrar Then
                    Recursive(Subfolder(i), fRecursive)
                End If


            Next

        End If

        FileNames = System.IO.Directory.GetFiles(sourceDir)

        Try
            For I As Integer = 0 To FileNames.Length - 1
                aFicherosCopia.Add(FileNames(I))
            Next

        Catch ex As Exception

        End Try


        Return values
    End Function

End Module
