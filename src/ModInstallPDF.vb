Imports System.IO
Imports System.Reflection

Module ModInstallPDF

    ''' <summary>
    ''' On the web this returns False without writing anything.
    ''' </summary>
    Friend Function ModPDFinstall() As Boolean
        Dim bInstalled As Boolean = False
        If ModCustomer.bmWeb Then Return False 'not updating the web server
        Try
            Dim sfile As String = "PdfSharp-gdi.dll"
            Dim smPath As String = modfunGetOurFolder() & sfile
            Dim oAssembly = Assembly.GetExecutingAssembly()

            ' Get the list of resources in the assembly
            Dim resources = oAssembly.GetManifestResourceNames()
            For Each resourceName In resources
                ' The first resource whose name contains the DLL name, compared
                ' case-insensitively, is written next to the program. FileMode.Create
                ' overwrites any existing copy.
                If resourceName.ToLower().IndexOf(sfile.ToLower()) <> -1 Then
                    ' Get the resource stream and write it to the file path
                    Using resourceStream = oAssembly.GetManifestResourceStream(resourceName)
                        If resourceStream IsNot Nothing Then
                            Using reader = New BinaryReader(resourceStream)
                                Dim buffer = reader.ReadBytes(resourceStream.Length)
                                Using fileStream = New FileStream(smPath, FileMode.Create)
                                    Using writer = New BinaryWriter(fileStream)
                                        writer.Write(buffer)
                                    End Using
                                End Using
                            End Using
                        End If
                    End Using
                    Exit For
                End If
            Next
            ' Also returns True when no resource matched and nothing was written.
            bInstalled = True
        Catch ex As Exception
            MsgBox("Error initializing PDF resource file" & smFeed & ex.ToString(), MsgBoxStyle.Information)
            bInstalled = False
        End Try
        Return bInstalled
    End Function

End Module
